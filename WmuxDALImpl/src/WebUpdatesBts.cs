/*
 * Extends the shared server-parameter list with values from a BTS and the CPEs in its sector.
 * After the base entries are added, the override adds the default view and the channel bandwidth.
 * It then walks the sector's CPEs once and packs each per-CPE quantity into its own pipe-separated
 * string. Because all the strings are built in the same loop, position n in each one refers to the
 * same CPE. Any exception is logged and swallowed, so entries added before the failure stay in the
 * list.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    // class for updating parameters in server for BTS
    public class WebUpdatesBts : WebUpdatesManager
    {
        protected override void UpdateValuesList()
        {
            base.UpdateValuesList();
            try
            {
                _values.Add(GlobalConsts.eServerParams.DefaultView, ((int)_settings.DefaultView).ToString());
                // ToList materialises the CPE sequence before the loop, so every string below is
                // built from one enumeration.
                var cpes = IoC.Get<IDataAccess>().Sector.Cpes.ToList();

                // channel BW
                _values.Add(GlobalConsts.eServerParams.CurCh, Device.ChannelManager.ChannelBW.ToString());

                string range = string.Empty;
                string dlLimit = string.Empty;
                string ulLimit = string.Empty;
                string dlThroughput = string.Empty;
                // rss
                string rssBts = string.Empty;
                string rssCpe = string.Empty;
                string atpcData = string.Empty;

                foreach (ICpeRemote cpe in cpes)
                {
                    // Each value is followed by a pipe: for ranges 5 and 12 the string becomes
                    // "5|12|" and is trimmed to "5|12" below.
                    range += cpe.Range + "|";

                    // RVM
                    dlLimit += cpe.Throughput.LimitedDLThroughput + "|";
                    ulLimit += cpe.Throughput.LimitedULThroughput + "|";
                    dlThroughput += cpe.NumOfResources.DownLink + "|";
                    
                    // rss
                    rssBts += cpe.RssData.RssBts + "|";
                    rssCpe += cpe.RssData.RssCpe + "|";

                    // ATPC
                    atpcData += cpe.Atpc.RowData + "|";
                }

                // With no CPEs the string stays empty and the entry is left out instead of being
                // sent blank; a CPE whose value prints as empty still adds its pipe, so the entry
                // is kept.
                if (range.Length > 0)
                {
                    _values.Add(GlobalConsts.eServerParams.OTARange, range.Remove(range.Length - 1));
                }

                if (dlLimit.Length > 0)
                {
                    _values.Add(GlobalConsts.eServerParams.DLLimit, dlLimit.Remove(dlLimit.Length - 1));
                }

                if (ulLimit.Length > 0)
                {
                    _values.Add(GlobalConsts.eServerParams.ULLimit, ulLimit.Remove(ulLimit.Length - 1));
                }

                if (dlThroughput.Length > 0)
                {
                    _values.Add(GlobalConsts.eServerParams.DLResource, dlThroughput.Remove(dlThroughput.Length - 1));
                }

                if (rssBts.Length > 0)
                {
                    _values.Add(GlobalConsts.eServerParams.RSSBTS, rssBts.Remove(rssBts.Length - 1));
                }

                if (rssCpe.Length > 0)
                {
                    _values.Add(GlobalConsts.eServerParams.RSSCPE, rssCpe.Remove(rssCpe.Length - 1));
                }

                if (atpcData.Length > 0) 
                {
                    _values.Add(GlobalConsts.eServerParams.ATPCData, atpcData.Remove(atpcData.Length - 1));
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private IBts Device
        {
            // The cast throws if _device is not an IBts; inside UpdateValuesList that exception is
            // caught and logged.
            get { return (IBts)_device; }
        }
    }
}
