/*
 * Extends the web updates list with point-to-point link data. After the base entries it adds the
 * default view, then reads from the CPE and the chosen local device: channel bandwidth, range,
 * estimated throughput, resources, RSS and ATPC data. Any exception stops further additions and is
 * logged, and entries added before it stay in place.
 */
using Caliburn.Micro;
using WmuxDALIntefaces;
using Consts = WmuxCommonCS.GlobalConsts;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALImpl
{
    public class WebUpdatesPtp : WebUpdatesManager
    {
        protected override void UpdateValuesList()
        {
            base.UpdateValuesList();

            try
            {
                _values.Add(Consts.eServerParams.DefaultView, ((int)_settings.DefaultView).ToString());

                var cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
                // When the CPE link is up the channel bandwidth is read from the BTS; otherwise it
                // comes from the local device.
                var localDevice = cpe.LinkState == eCpeStates.CPE_LINK
                                      ? IoC.Get<IDataAccess>().PtpDataLayer.Bts
                                      : IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;


                _values.Add(Consts.eServerParams.Ptp_current_channel_BW, localDevice.ChannelManager.ChannelBW.ToString());
                _values.Add(Consts.eServerParams.Ptp_range_to_cpe, cpe.Range.ToString());
                _values.Add(Consts.eServerParams.Ptp_estimated_DL_throughput, cpe.Throughput.DLThroughput.ToString());
                _values.Add(Consts.eServerParams.Ptp_estimated_UL_throughput, cpe.Throughput.ULThroughput.ToString());
                // Only the downlink resource count is reported, and an empty string is sent when
                // NumOfResources is null.
                _values.Add(Consts.eServerParams.Ptp_resources, cpe.NumOfResources != null ? cpe.NumOfResources.DownLink.ToString() : "");

                _values.Add(Consts.eServerParams.RSS_CPE, cpe.RssData.RssCpe.ToString());
                _values.Add(Consts.eServerParams.RSS_BS, cpe.RssData.RssBts.ToString());
                _values.Add(Consts.eServerParams.AtpcRowData, cpe.Atpc.RowData);
            }
            catch (System.Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }

        }

    }

}
