/*
 * Read-only uplink and downlink percentages of a BE ratio.
 */
namespace WmuxDALIntefaces
{
    public interface IBeRatio : LogoFX.Data.IModel
    {
        int UplinkPercentage { get; }

        int DownlinkPercentage { get; }
    }
}
