/*
 * Adds a settable azimuth and central angle to geographic information.
 */
namespace WmuxDALIntefaces
{
    public interface IBtsGeoInformation : IGeoInformation
    {
        int Azimuth { get; set; }

        int CenteralAngle { get; set; }
    }
}
