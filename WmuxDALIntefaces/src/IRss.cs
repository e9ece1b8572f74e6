/*
 * Gives RSS figures for the Bts and Cpe sides: overall, balance and per channel for three
 * channels. Only the Cpe mobility threshold can be set.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IRss : IModel, IClonable<IRss>
    {
        int RssBts { get; }
        int RssCpe { get; }
        int RssBalanceBts { get; }
        int RssBalanceCpe { get; }
        int RssMobilityThresholdCpe { get; set; }

        int RssBtsCh1 { get; }
        int RssCpeCh1 { get; }
        int RssBtsCh2 { get;}
        int RssCpeCh2 { get;}
        int RssBtsCh3 { get;}
        int RssCpeCh3 { get;}

        int RssHoMobilityThreshold { get;}
    }
}
