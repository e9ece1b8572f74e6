/*
 * Adds a directly connected CPE's values to the server-parameter list after the base entries:
 * channel bandwidth, DL and UL throughput, both RSS readings and the ATPC row data, each as a
 * single value rather than the pipe-separated lists the BTS variant builds.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class WebUpdatesCpeDirect : WebUpdatesManager
    {
        protected override void UpdateValuesList()
        {
            base.UpdateValuesList();
            try
            {
                _values.Add(GlobalConsts.eServerParams.CurCh, Device.ChannelManager.ChannelBW.ToString());
                _values.Add(GlobalConsts.eServerParams.DLLimit, Device.Throughput.DLThroughput.ToString());
                _values.Add(GlobalConsts.eServerParams.ULLimit, Device.Throughput.ULThroughput.ToString());

                _values.Add(GlobalConsts.eServerParams.RSSBTS, Device.RssData.RssBts.ToString());
                _values.Add(GlobalConsts.eServerParams.RSSCPE, Device.RssData.RssCpe.ToString());
                _values.Add(GlobalConsts.eServerParams.ATPCData, Device.Atpc.RowData);
            }
            catch (Exception ex)
            {
                // A failure here, including a failed cast in Device, is logged and swallowed, and
                // entries already added stay.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private ICpeDirect Device
        {
            get { return (ICpeDirect) _device; }
        }
    }
}
