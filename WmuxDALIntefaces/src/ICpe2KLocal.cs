/*
 * Local 2K CPE that adds a band description and a link status.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface ICpe2KLocal:I2KDevice
    {
        string BandDescription { get;}
        GlobalConsts.eLinkStatus LinkStatus { get; }
    }
}
