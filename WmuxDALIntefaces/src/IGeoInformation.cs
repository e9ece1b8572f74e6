/*
 * Cloneable geographic model in which device and base latitude and longitude are settable.
 * Altitude, GPS state and time, satellite count and the azimuth value are read-only.
 */
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IGeoInformation : IModel, IClonable<IGeoInformation>
    {
        double DeviceLatitude { get; set; }

        double DeviceLongitude { get; set; }

        double DeviceAltitude { get; }

        double BaseLatitude { get; set; }

        double BaseLongitude { get; set; }

        GpsStates GpsState { get; }

        string GpsTime { get; }

        int NumOfSatellites { get; }

        // Satellite2BsAzimuth
        int BsaAzimuth { get; }
        
    }
}
