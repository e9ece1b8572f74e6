/*
 * Builds the tab-separated text of a link monitor log: GetMonitorTitle returns the header row and
 * CollectOneRowMonitor returns one data row that starts with the current time. Both walk the same
 * sections in the same order: radio, then Ethernet, then a TDM part picked by link type, and for
 * e800 by whether both sites' IDUs are IP100H with TDM type support. Private Append*Title and
 * Collect* helpers write into the caller's StringBuilder. They read the shared Link state (local
 * and remote monitors, site reflectors, product IDs) afresh on every call. Optional columns depend
 * on the ATDD, ARA, OPO and TDM backup feature checks, and the section helpers catch and log their
 * own exceptions, so a failing section drops its remaining columns while the rest are still
 * written.
 */
using System;
using System.Linq;
using System.Text;
using WmuxMVCInterfaces;
using WmuxCommonCS;
using System.Collections;
using WmuxBusinessLogic;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Keeps no per-call state beyond constant separators, so two calls made while Link changes can
    /// see different feature flags and produce different column sets.
    /// </summary>
    public class CMonitorDataCollectorModel : IMonitorDataCollectorModel
    {
        private readonly string NL = System.Environment.NewLine;
        /// <summary>
        /// Separator written before every column after the first, so a row looks like
        /// "time&lt;TAB&gt;rss local&lt;TAB&gt;rss remote..." with no trailing tab.
        /// </summary>
        private readonly char T = '\t';
        private readonly string DT = "\t\t";
        /// <summary>
        /// Full scale of the ATDD threshold; dividing by 10 maps 0..1000 onto 0.0..100.0 in
        /// GetATTDValue.
        /// </summary>
        private const int TX_MAX_VALUE = 1000;

        #region IMonitorDataCollectorModel Members
        /// <summary>
        /// Builds one data row: timestamp, radio values, Ethernet values, then TDM values when
        /// trunks exist. The builder is returned unconverted, and it is null when an exception
        /// escapes the section helpers.
        /// </summary>
        public StringBuilder CollectOneRowMonitor()
        {
            StringBuilder strBuilder = new StringBuilder();
            try
            {

                // Monitor data objects are fetched once and reused for all eight Ethernet rate
                // columns below.
                CMonitorDataObj localMDO = Link.LocalMonitor.MonitorDataObj;
                CMonitorDataObj remoteMDO = Link.RemoteMonitor.MonitorDataObj;
                // DateTime.ToString() with no format uses the current culture's short date and
                // long time pattern, so the timestamp layout depends on the machine's culture
                // settings.
                strBuilder.Append(DateTime.Now.ToString());
                // Adds the local and remote RX power, plus the ATDD ratio when both sites and the
                // master support it.
                CollectRadioInterface(strBuilder);
                //Eth View
                strBuilder.Append(T).Append(string.Format(
                    Math.Round(Link.LocalMonitor.CurrentEthThroughput, 1).ToString(), "0.0"));
                strBuilder.Append(T).Append(string.Format(
                    Math.Round(Link.RemoteMonitor.CurrentEthThroughput, 1).ToString(), "0.0"));

                // The rates go out as local/remote pairs in this order: Tx frames, Rx frames, Tx
                // KBps, Rx KBps.
                strBuilder.Append(T).Append(localMDO.TxRateFrames);
                strBuilder.Append(T).Append(remoteMDO.TxRateFrames);
                strBuilder.Append(T).Append(localMDO.RxRateFrames);
                strBuilder.Append(T).Append(remoteMDO.RxRateFrames);
                strBuilder.Append(T).Append(localMDO.TxRateKBps);
                strBuilder.Append(T).Append(remoteMDO.TxRateKBps);
                strBuilder.Append(T).Append(localMDO.RxRateKBps);
                strBuilder.Append(T).Append(remoteMDO.RxRateKBps);
                // Applies only to text already in the builder (timestamp, radio and Ethernet
                // columns), so any "--" there becomes "-1". The "--" placeholders written later by
                // CollectTDMInterface2000 come after this call and stay as "--".
                strBuilder.Replace("--", "-1");
                // With zero current trunks the row gets no TDM columns at all. GetMonitorTitle
                // makes no such check, so the header can still list TDM columns.
                if (Link.BasicDataObj.CurrentTrunksNbr > 0)
                {
                    // The e2000 branch writes the display form of TDM quality, while e800 writes
                    // the raw TDMQuality value. Any other link type adds no TDM columns.
                    switch (Link.LinkType)
                    {
                        case GlobalConsts.eProjectType.e2000:
                            strBuilder.Append(T).Append(
                                Link.LocalMonitor.TDMQualityDisplay);
                            strBuilder.Append(T).Append(
                                Link.RemoteMonitor.TDMQualityDisplay);
                            CollectTDMInterface2000(strBuilder);
                            break;
                        case GlobalConsts.eProjectType.e800:
                            strBuilder.Append(T).Append(
                                Link.LocalMonitor.TDMQuality);
                            strBuilder.Append(T).Append(
                                Link.RemoteMonitor.TDMQuality);
                            // TdmTypeSupportedWithMC has no exception handling of its own, so an
                            // exception while evaluating it reaches the outer catch and the whole
                            // row becomes null.
                            if (TdmTypeSupportedWithMC)
                            {
                                CollectTDMInterface1800(strBuilder);
                            }
                            else
                            {
                                CollectTDMInterface1000(strBuilder);
                            }
                            break;
                        default:
                            break;
                    }//switch
                }//if TDM exist
                return strBuilder;
            }
            catch (Exception ex)
            {
                // Callers must expect null here, not a partial row.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Builds the header row in the same section order as CollectOneRowMonitor, with site names
        /// in parentheses to tell local columns from remote ones. It returns an empty string only
        /// when an exception escapes the section helpers.
        /// </summary>
        public string GetMonitorTitle()
        {
            StringBuilder strBuilder = new StringBuilder();
            try
            {

                //Date&Time
                strBuilder.Append(GlobalResource.genDateTime);
                //Radio Interface
                AppendRadioInterfaceTitle(strBuilder);
                //Ethernet Interface
                AppendEthernetInterfaceTitle(strBuilder);
                //TDM Interface
                switch (Link.LinkType)
                {
                    // This switch has no default, so link types other than e2000 and e800 get no
                    // TDM headers.
                    case GlobalConsts.eProjectType.e2000:
                        AppendTDMTitle2000(strBuilder);
                        break;
                    case GlobalConsts.eProjectType.e800:
                        // Uses the same IP100H check as CollectOneRowMonitor to choose between the
                        // 1800 and 1000 header layouts.
                        if (TdmTypeSupportedWithMC)
                        {
                            AppendTDMTitle1800(strBuilder);
                        }
                        else
                        {
                            AppendTDMTitle1000(strBuilder);
                        }
                        break;
                }
                return strBuilder.ToString();

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }
        }

        #endregion

        //The function build the title String for the radio interface view in monitor.
        private void AppendRadioInterfaceTitle(StringBuilder p_strBuilder)
        {
            // Writes the RSS header pair and, when ATDD is supported, a single TX ratio header. A
            // null builder leaves the output unchanged.
            try
            {
                if (p_strBuilder == null)
                {
                    return;
                }
                // ATTD column
                //RSS
                p_strBuilder.Append(T).Append(GlobalResource.ctlRadioInterfaceTxt_RssTitle).Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(GlobalResource.ctlRadioInterfaceTxt_RssTitle).Append(
                     " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                // Uses the same IsAtddSupported check as CollectRadioInterface, which decides
                // whether the ratio value is written. The property is evaluated separately on each
                // call.
                if (IsAtddSupported)
                {
                    p_strBuilder.Append(T).Append(GetATDDTitle());
                }
            }//try
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function build the title String for the ethernet interface view in monitor.
        private void AppendEthernetInterfaceTitle(StringBuilder p_strBuilder)
        {
            // Writes the Ethernet headers: an optional ARA pair, then Rx and Tx frames-per-second
            // pairs, then Rx and Tx Mbps pairs, each pair ordered local then remote.
            try
            {
                if (p_strBuilder == null)
                {
                    return;
                }
                String ethViewTitle = String.Empty;
                //---------------------------------------------------------
                // Append ARA value
                //---------------------------------------------------------
                if (Link.LocalProductId.ARASupported)
                {
                    // The full-channel title is used only when the local product supports frame
                    // fill and both sites are in FullMptChannel mode. If either site uses another
                    // mode, the standard title is used.
                    if (Link.LocalProductId.FrameFillSupported &&
                        Link.LocalSiteReflector.FrameFillMode ==
                            GlobalConsts.eFrameFillMode.FullMptChannel &&
                        Link.RemoteSiteReflector.FrameFillMode ==
                            GlobalConsts.eFrameFillMode.FullMptChannel)
                    {
                        ethViewTitle = GlobalResource.ctlEthServiceFullTxt_Title;
                    }
                    else
                    {
                        ethViewTitle = GlobalResource.ctlEthServiceTxt_Title;
                    }
                    // The same chosen title is written twice, suffixed with the local and then the
                    // remote site name.
                    p_strBuilder.Append(T).Append(
                        ethViewTitle).Append(" (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        ethViewTitle).Append(" (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }//if ARA supported
                //---------------------------------------------------------
                // Append Frames per second value
                //---------------------------------------------------------
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewRx + "[Fps]").Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewRx + "[Fps]").Append(
                    " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewTx + "[Fps]").Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewTx + "[Fps]").Append(
                    " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                //---------------------------------------------------------
                // Append Kbps value
                //---------------------------------------------------------
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewRx + "[Mbps]").Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewRx + "[Mbps]").Append(
                    " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewTx + "[Mbps]").Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlEthServiceTxt_EthViewTx + "[Mbps]").Append(
                    " (").Append(Link.RemoteSiteReflector.Name).Append(")");
            }//try
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function build the title String for the TDM interface view in monitor (Project Type 2000).
        private void AppendTDMTitle2000(StringBuilder p_strBuilder)
        {
            // The null check sits outside the try, so a null builder returns silently without
            // logging.
            if (p_strBuilder == null)
            {
                return;
            }
            try
            {
                // The ARA pair is added only when the local product reports ARA support. The
                // remote product is not checked.
                if (Link.LocalProductId.ARASupported)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService2000Txt_TBFRTiltle).Append(
                        " (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService2000Txt_TBFRTiltle).Append(
                        " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }
                // One pair is written per service slot up to MaximalService, whether or not that
                // trunk is active, and numbered from 1 ("#1", "#2", ...). CollectTDMInterface2000
                // fills inactive slots with "--", so the count stays fixed.
                for (int i = 0; i < Link.LinkManager.MaximalService; i++)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " #").Append(
                        i + 1).Append(" (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " #").Append(
                        i + 1).Append(" (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }
                // A single errors pair covers all services, to match the single TDMCurrentDrops
                // pair in the data row.
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlTDMService1800Txt_lblErrors).Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlTDMService1800Txt_lblErrors).Append(
                    " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                // Hot standby is one column with no site suffix, because its value comes from the
                // master site only.
                if (OPOSupported)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService1800Msg_HotStandbyStatus);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function build the title String for the TDM interface view in monitor (Project Type 800).
        private void AppendTDMTitle1000(StringBuilder p_strBuilder)
        {
            // Builds the e800 header layout used when the IP100H/TDM-type check fails: an optional
            // ARA pair, one pair per current trunk, then the backup headers.
            if (p_strBuilder == null)
            {
                return;
            }
            try
            {
                if (Link.LocalProductId.ARASupported)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService1000Txt_TdmViewARA + "[%]").Append(
                        " (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService1000Txt_TdmViewARA + "[%]").Append(
                        " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }
                // The loop is bounded by the current trunk count, so zero trunks produces no
                // per-trunk headers.
                for (int i = 0; i < Link.BasicDataObj.CurrentTrunksNbr; i++)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " #").Append(
                        i + 1).Append(" (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " #").Append(
                        i + 1).Append(" (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }
                // A separate try keeps the trunk headers already written when evaluating or
                // appending the backup headers fails.
                try
                {
                    if (TDMBackupSupported)
                    {
                        p_strBuilder.Append(T).Append(
                            GlobalResource.ctlTDMService1000Msg_ExternalEquipment + " " +
                            GlobalResource.ctlTDMService1000Msg_LineState).Append(
                            " (").Append(Link.LocalSiteReflector.Name).Append(")");
                        p_strBuilder.Append(T).Append(
                            GlobalResource.ctlTDMService1000Msg_ExternalEquipment + " " +
                            GlobalResource.ctlTDMService1000Msg_LineState).Append(
                            " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                        // Backup link activity is a single column. CollectTDMInterface1000 fills
                        // it with a label and a value joined without a tab.
                        p_strBuilder.Append(T).Append(
                            GlobalResource.ctlTDMService1000Msg_BackupLinkActivity);
                    }//if
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function build the title String for the TDM interface view in monitor
        private void AppendTDMTitle1800(StringBuilder p_strBuilder)
        {
            // The e800 layout for IP100H on both sites: ARA pair, per-trunk pairs, one errors pair
            // and an optional hot standby column, mirroring CollectTDMInterface1800.
            if (p_strBuilder == null)
            {
                return;
            }
            try
            {
                if (Link.LocalProductId.ARASupported)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService1000Txt_TdmViewARA + "[%]").Append(
                        " (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        GlobalResource.ctlTDMService1000Txt_TdmViewARA + "[%]").Append(
                        " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }
                // Numbering starts at 1, so with 2 trunks the headers run "#1 (local)", "#1
                // (remote)", "#2 (local)", "#2 (remote)".
                for (int i = 0; i < Link.BasicDataObj.CurrentTrunksNbr; i++)
                {
                    p_strBuilder.Append(T).Append(
                        GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " #").Append(
                        i + 1).Append(" (").Append(Link.LocalSiteReflector.Name).Append(")");
                    p_strBuilder.Append(T).Append(
                        GlobalResource.frmCnfgMilRTTxt_ColumnHeader4 + " #").Append(
                        i + 1).Append(" (").Append(Link.RemoteSiteReflector.Name).Append(")");
                }
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlTDMService1800Txt_lblErrors).Append(
                    " (").Append(Link.LocalSiteReflector.Name).Append(")");
                p_strBuilder.Append(T).Append(
                    GlobalResource.ctlTDMService1800Txt_lblErrors).Append(
                    " (").Append(Link.RemoteSiteReflector.Name).Append(")");
                if (OPOSupported)
                {
                    p_strBuilder.Append(T).Append(
                    GlobalResource.ctlTDMService1800Msg_HotStandbyStatus);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function collect the radio interface data in monitor
        private void CollectRadioInterface(StringBuilder p_strBuild)
        {
            // There is no null check, so a null builder throws inside the try and is only logged.
            // An exception from GetATTDValue, which has no handler of its own, is caught here too,
            // dropping just the ratio column.
            try
            {
                p_strBuild.Append(T).Append(Link.LocalMonitor.MonitorDataObj.RXPower);
                p_strBuild.Append(T).Append(Link.RemoteMonitor.MonitorDataObj.RXPower);
                // Must use the same condition as AppendRadioInterfaceTitle so that the ratio
                // column appears in both rows or in neither.
                if (IsAtddSupported)
                {
                    p_strBuild.Append(T).Append(GetATTDValue());
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function get the radio interface TX ratio string.
        private string GetATTDValue()
        {
            // Returns the threshold and its complement as percentages with one decimal, separated
            // by "/". For example, a write-community master with Current 650 gives "65.0/35.0",
            // and any other community with Current 650 gives threshold 350 and "35.0/65.0".
            int currentTreshold = 0;
            float AtddValue = 0.0f;
            float notAtddValue = 0.0f;

            // Only a Write master community reads Current directly. Every other community type
            // uses its complement against TX_MAX_VALUE, which swaps the two halves of the ratio.
            if (Link.MasterSiteReflector.MasterCommunityType ==
                GlobalConsts.eCommunityType.Write)
            {
                currentTreshold = Link.MasterSiteReflector.AtddMasterObj.Current;
            }
            else
            {
                currentTreshold = TX_MAX_VALUE - Link.MasterSiteReflector.AtddMasterObj.Current;
            }

            // Dividing by 10.0f scales 0..1000 into a percentage, and rounding to one decimal
            // matches the F1 formatting below.
            AtddValue = Convert.ToSingle(Math.Round((currentTreshold / 10.0f), 1));
            notAtddValue = Convert.ToSingle(Math.Round((TX_MAX_VALUE - currentTreshold) / 10.0f, 1));

            // F1 always shows one decimal, so 70 prints as "70.0", not "70". The number text
            // follows the current culture's decimal separator.
            return AtddValue.ToString("F1") + "/" + notAtddValue.ToString("F1");
        }

        //The function get the TX raio interface title view
        private string GetATDDTitle()
        {
            // The F variant of the label is the default. It is kept when HSSState is null, when
            // the operating state is any other value, or when an exception is logged.
            string title = GlobalResource.ctlRadioInterfaceTxt_lblTxRatioF;
            try
            {
                if (Link.MasterSiteReflector.HSSState != null)
                {

                    // Only the two ATPC-related operating states switch to the plain TX ratio
                    // label.
                    if (Link.MasterSiteReflector.HSSState.
                        CurrentOperatingState == GlobalConsts.eHSSOperatingStates.AtpcOnly
                        || Link.MasterSiteReflector.HSSState.CurrentOperatingState ==
                        GlobalConsts.eHSSOperatingStates.AtpcPlusHconfig)
                    {
                        title = GlobalResource.ctlRadioInterfaceTxt_lblTxRatio;
                    }
                }

            }//try
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return title;
        }

        //The function collect the TDM interface data in monitor (Project Type 1000).
        private void CollectTDMInterface1000(StringBuilder p_stringBuilder)
        {
            // Writes four columns per trunk (local status, remote status, local drops, remote
            // drops) and then the optional backup columns. The per-trunk header loop in
            // AppendTDMTitle1000 writes two headers per trunk.
            try
            {
                CMonitorDataObj localMDO = Link.LocalMonitor.MonitorDataObj;
                CMonitorDataObj remoteMDO = Link.RemoteMonitor.MonitorDataObj;

                //------------------------------------------------------------------------
                // Collect line status
                //------------------------------------------------------------------------
                GlobalConsts.eTrunkStatus lineStatus = (GlobalConsts.eTrunkStatus)(-1);
                // The trunk count is read once before the loop, so a change during the loop does
                // not alter the number of iterations.
                for (int i = 0, trunNumber = Link.BasicDataObj.CurrentTrunksNbr; i < trunNumber; i++)
                {
                    // The raw status integer is cast to the enum. Enum.ToString on a value the
                    // enum does not define returns the number as text, so unknown codes still
                    // appear in the row.
                    lineStatus = (GlobalConsts.eTrunkStatus)localMDO.get_TDMLineStatus(i);
                    p_stringBuilder.Append(T).Append(lineStatus.ToString());
                    lineStatus = (GlobalConsts.eTrunkStatus)remoteMDO.get_TDMLineStatus(i);
                    p_stringBuilder.Append(T).Append(lineStatus.ToString());
                    //------------------------------------------------------------------------
                    // Collect Drops
                    //------------------------------------------------------------------------
                    p_stringBuilder.Append(T).Append(localMDO.get_TDMCurrentDrops(i));
                    p_stringBuilder.Append(T).Append(remoteMDO.get_TDMCurrentDrops(i));
                }
                //Support backup TDM
                try
                {
                    // The backup columns read line status at index 1 and TDMBackupState(1) for
                    // both sides, whatever the trunk count. They repeat the second line's status
                    // already written by the loop when there are at least two trunks.
                    if (TDMBackupSupported)
                    {
                        //------------------------------------------------------------------------
                        // Collect line status
                        //------------------------------------------------------------------------
                        lineStatus = (GlobalConsts.eTrunkStatus)localMDO.get_TDMLineStatus(1);
                        p_stringBuilder.Append(T).Append(lineStatus.ToString());
                        lineStatus = (GlobalConsts.eTrunkStatus)remoteMDO.get_TDMLineStatus(1);
                        p_stringBuilder.Append(T).Append(lineStatus.ToString());

                        //------------------------------------------------------------------------
                        // Collect Text state
                        //------------------------------------------------------------------------
                        if ((Link.LocalMonitor.TDMBackupState(1).TDMBackupCurrentActiveLink ==
                            CTDMBackupState.eTDMBackupCurrentActiveLinks.eExternalLinkIsActive))
                        {
                            // The resource label's ":" is turned into " is ", so the column reads
                            // as a sentence, for example "...TDM is " followed by the active-link
                            // text.
                            p_stringBuilder.Append(T).Append(
                                GlobalResource.ctlTDMService1000Txt_lblTDMExternal.Replace(
                                ":", " is "));
                        }
                        else
                        {
                            p_stringBuilder.Append(T).Append(
                                GlobalResource.ctlTDMService1000Txt_lblTDM.Replace(
                                ":", " is "));
                        }

                        // This is appended with no leading tab, so the label and the active-link
                        // display value form one column under the single backup activity header.
                        p_stringBuilder.Append((Link.LocalMonitor.
                            TDMBackupState(1).TDMBackupCurrentActiveLinkDisplayValue));

                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }//try
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function collect the TDM interface data in monitor (Project Type 1800).
        private void CollectTDMInterface1800(StringBuilder p_stringBuilder)
        {
            // Writes line status per trunk for both sides, then a single drops pair and an
            // optional hot standby value, matching AppendTDMTitle1800.
            try
            {
                CMonitorDataObj localMDO = Link.LocalMonitor.MonitorDataObj;
                CMonitorDataObj remoteMDO = Link.RemoteMonitor.MonitorDataObj;

                //------------------------------------------------------------------------
                // Collect line status
                //------------------------------------------------------------------------
                GlobalConsts.eTrunkStatus lineStatus = (GlobalConsts.eTrunkStatus)(-1);
                // Zero trunks writes no status columns, but the drops pair below is still written
                // whenever this method runs.
                for (int i = 0, trunNumber = Link.BasicDataObj.CurrentTrunksNbr; i < trunNumber; i++)
                {
                    lineStatus = (GlobalConsts.eTrunkStatus)localMDO.get_TDMLineStatus(i);
                    p_stringBuilder.Append(T).Append(lineStatus.ToString());
                    lineStatus = (GlobalConsts.eTrunkStatus)remoteMDO.get_TDMLineStatus(i);
                    p_stringBuilder.Append(T).Append(lineStatus.ToString());
                }
                //------------------------------------------------------------------------
                // Collect Drops
                //------------------------------------------------------------------------
                p_stringBuilder.Append(T).Append(localMDO.get_TDMCurrentDrops(0));
                // Drops are read only for index 0, giving one local/remote pair for the whole link
                // rather than one per trunk.
                p_stringBuilder.Append(T).Append(remoteMDO.get_TDMCurrentDrops(0));
                //------------------------------------------------------------------------
                // Collect Hot Standby Active Link
                //------------------------------------------------------------------------
                if (OPOSupported)
                {
                    // Hot standby comes from the master site, so it is one column. OPOSupported
                    // has already confirmed that both sites' hot standby objects are present.
                    p_stringBuilder.Append(T).Append(
                        Link.MasterSiteReflector.HotStandbyObj.HotStandbyDisplayValue);
                }
            }//try
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        //The function collect the TDM interface data in monitor (Project Type 2000).
        private void CollectTDMInterface2000(StringBuilder p_stringBuilder)
        {
            // Writes one status pair per service slot up to MaximalService, using ActiveTrunks to
            // choose between real status and "--" placeholders, then the link-wide drops pair and
            // optional hot standby.
            try
            {
                CMonitorDataObj localMDO = Link.LocalMonitor.MonitorDataObj;
                CMonitorDataObj remoteMDO = Link.RemoteMonitor.MonitorDataObj;

                GlobalConsts.eTrunkStatus lineStatus = (GlobalConsts.eTrunkStatus)(-1);
                // The master's ActiveTrunks integer becomes a bit array, and bit i decides whether
                // slot i is reported. Indexing past the array's length would throw and be logged,
                // ending the section early.
                BitArray ba = GlobalMethods.convertIntToBitArray(Link.MasterSiteReflector.ActiveTrunks);
                for (int i = 0; i < Link.LinkManager.MaximalService; i++)
                {
                    if (ba[i])
                    {
                        lineStatus = (GlobalConsts.eTrunkStatus)localMDO.get_TDMLineStatus(i);
                        p_stringBuilder.Append(T).Append(lineStatus.ToString());
                        lineStatus = (GlobalConsts.eTrunkStatus)remoteMDO.get_TDMLineStatus(i);
                        p_stringBuilder.Append(T).Append(lineStatus.ToString());
                    }
                    else
                    {
                        // These placeholders come after the "--" to "-1" replacement in
                        // CollectOneRowMonitor, so they reach the output as "--".
                        p_stringBuilder.Append(T).Append("--");
                        p_stringBuilder.Append(T).Append("--");
                    }
                }
                // The property form without an index is used here, giving a single drops value per
                // side.
                p_stringBuilder.Append(T).Append(localMDO.TDMCurrentDrops);
                p_stringBuilder.Append(T).Append(remoteMDO.TDMCurrentDrops);
                if (OPOSupported)
                {
                    p_stringBuilder.Append(T).Append(
                        Link.MasterSiteReflector.HotStandbyObj.HotStandbyDisplayValue);
                }
            }//try
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        ///<summary>
        ///Return ATDD support status for Remote and Local site side
        ///</summary>
        ///<returns>True if supported else false</returns>
        private bool IsAtddSupported
        {
            get
            {
                // The && chain short-circuits, so Supported is read only after AtddMasterObj is
                // known to be non-null. Both local and remote products must support ATDD.
                if (Link.LocalProductId.AtddSupported && Link.RemoteProductId.AtddSupported
                    && Link.MasterSiteReflector.AtddMasterObj != null
                    && Link.MasterSiteReflector.AtddMasterObj.Supported)
                {
                    return true;
                }
                return false;
            }
        }

        ///<summary>
        ///Return OPO support status for Remote and Local site side
        ///</summary>
        ///<returns>True if supported else false</returns>
        private bool OPOSupported
        {
            get
            {
                try
                {
                    // A fresh Features value is filled by CommonSupportedFeatures through ref,
                    // based on both sides' agent versions. The OPO flag is read only if that call
                    // returns true.
                    CProductID.Features features = new CProductID.Features();
                    // Besides the common OPO feature, both sites' hot standby objects must exist
                    // and report support. Any exception while checking is logged and treated as
                    // not supported.
                    if (Link.LocalProductId.CommonSupportedFeatures(
                        Link.LocalProductId.AgentVersion,
                        Link.RemoteProductId.AgentVersion, ref features)
                        && features.OPO
                        && Link.LocalSiteReflector.HotStandbyObj != null
                        && Link.LocalSiteReflector.HotStandbyObj.Supported
                        && Link.RemoteSiteReflector.HotStandbyObj != null
                        && Link.RemoteSiteReflector.HotStandbyObj.Supported)
                    {
                        return true;
                    }
                    return false;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }

        ///<summary>
        ///Return TDM backup support status for Remote and Local site side 
        ///Only for 800 projects.
        ///</summary>
        ///<returns>True if supported else false</returns>
        private bool TDMBackupSupported
        {
            get
            {
                try
                {
                    //Mapping products agent versions to supported features structure.
                    CProductID.Features features = new CProductID.Features();
                    // Besides the common TDMBackup feature, the local monitor must expose
                    // TDMBackupState(1) and both IDUs must be IP100A. Only index 1 is checked,
                    // matching the fixed index used by the collectors.
                    if (Link.LocalProductId.CommonSupportedFeatures(
                        Link.LocalProductId.AgentVersion,
                        Link.RemoteProductId.AgentVersion, ref features)
                        && features.TDMBackup
                        && Link.LocalMonitor != null
                        && Link.LocalMonitor.TDMBackupState(1) != null
                        && Link.LocalSiteReflector.IDUObj != null
                        && Link.LocalSiteReflector.IDUObj.Type ==
                            BLConsts.eIDUType.IP100A
                        && Link.RemoteSiteReflector.IDUObj != null
                        && Link.RemoteSiteReflector.IDUObj.Type ==
                            BLConsts.eIDUType.IP100A)
                        {
                        return true;
                    }
                    return false;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }

        ///<summary>
        ///Return TDM with MC support status for Remote and Local site side 
        ///Only for 1800 projects.
        ///</summary>
        ///<returns>True if supported else false</returns>
        private bool TdmTypeSupportedWithMC
        {
            get
            {
                // Null IDU objects mean false. This getter has no exception handling, so any other
                // failure goes to its caller's handler.
                if (Link.LocalSiteReflector.IDUObj == null ||
                    Link.RemoteSiteReflector.IDUObj == null)
                {
                    return false;
                }
                if (!Link.LocalProductId.TdmTypeSupported ||
                    !Link.RemoteProductId.TdmTypeSupported)
                {
                    return false;
                }
                // Both sites must report TDM type support and both IDUs must be IP100H. One IP100H
                // side alone selects the 1000 layout.
                return Link.LocalSiteReflector.IDUObj.Type ==
                        BLConsts.eIDUType.IP100H &&
                   Link.RemoteSiteReflector.IDUObj.Type ==
                        BLConsts.eIDUType.IP100H;
            }
        }

    }//end class CMonitorDataCollectorModel
}//end WmuxBusinessLogic namespace
