/*
 * Gathers diagnostic text about the workstation, the radio link and its two sites, and hands each
 * finished section to the controller through ResponseData with a step number. Simple sections run
 * on one BackgroundWorker, using a collector delegate passed to RunDiagnosticRequestAsync.
 * Sections that need device data first raise BLInterrupt requests on Link.LinkManager. They
 * continue in the DataUpdated, FailedGetData, PM and table-response handlers, which re-post
 * themselves to the ISynchronizeInvoke thread before starting the worker. The site, history-event
 * and active-alarm chains query community 101 first and ask community 102 only once the first
 * answer arrives and the link is available. A shared m_Cancel flag stops collection loops and
 * follow-up requests until ClearCancelled resets it.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WmuxMVCInterfaces;
using WmuxCommonCS;
using System.ComponentModel;
using WmuxDALIntefaces;
using WmuxDALCommon;
using System.Reflection;
using eSteps = WmuxBusinessLogic.CDataStep;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// There is a single worker, so only one section is collected at a time. A request that arrives
    /// while another collection is running is dropped rather than queued, and the controller hears
    /// nothing for it.
    /// </summary>
    public class CGetDiagnosticsModel : IGetDiagnosticsModel, IDisposable
    {
        #region variables

        /// <summary>
        /// Receives every result and every failure through ResponseData. SetController must run
        /// before any request can complete, because no handler checks this field for null.
        /// </summary>
        private IGetDiagnosticsModelAdapter m_controller;
        /// <summary>
        /// The only worker. RunDiagnosticRequestAsync and SiteDataUpdated start it only when IsBusy
        /// is false. Dispose sets it to null, after which nothing can start a collection.
        /// </summary>
        private BackgroundWorker m_worker;
        /// <summary>
        /// Thread owner used by the event handlers to re-post themselves with BeginInvoke. This way
        /// the worker is started, and the controller is called, from that thread rather than from
        /// whichever thread raised the event.
        /// </summary>
        private ISynchronizeInvoke m_synchObject;
        /// <summary>
        /// Milliseconds slept after each of the ten monitor rows. MonitorDataRequested overwrites
        /// it, so with the default of 1000 a monitor section takes about ten seconds.
        /// </summary>
        private int m_monitorInterval = 1000;
        /// <summary>
        /// Line separator and indentation pieces shared by every collector: T indents one level of
        /// the tab-separated report and DT two levels.
        /// </summary>
        private readonly String NL = Environment.NewLine;
        private readonly Char T = '\t';
        private readonly String DT = '\t'.ToString() + '\t'.ToString();
        /// <summary>
        /// Source of the event-log text that RunWorkerCompleted appends to the eLog section. It is
        /// set by EventLogsRequested; while it is null that text is skipped.
        /// </summary>
        private ICollectData m_frmLogger;
        /// <summary>
        /// Performance-monitor model created by PMDataRequested. Its handlers are removed and it is
        /// disposed as soon as it reports data or failure.
        /// </summary>
        private IGetDiagnosticsPMModel m_pmModel;
        /// <summary>
        /// Active-alarms model created anew by each ActiveAlarmsDataRequested. TableAsynchResponse
        /// also uses it to turn interface ids into descriptions.
        /// </summary>
        private IActiveAlarmsModel m_AAModel;
        /// <summary>
        /// Accumulates the alarm tables of both sites across two separate TableAsynchResponse
        /// calls, so that one ResponseData can report them together.
        /// </summary>
        private StringBuilder m_ActiveAlarmsData;
        /// <summary>
        /// Sticky cancel flag. OperationCancelled(true) sets it, the collectors and follow-up
        /// chains read it, and only ClearCancelled clears it.
        /// </summary>
        private bool m_Cancel;
        #endregion

        #region ctor and dtor

        /// <summary>
        /// Only stores the adapter that receives results; no events are wired here.
        /// </summary>
        public void SetController(IGetDiagnosticsModelAdapter p_controller)
        {
            m_controller = p_controller;
        }

        /// <summary>
        /// Wires DoWork and RunWorkerCompleted onto a fresh worker and subscribes to the site
        /// reflectors. AddEvents subscribes only when Link.LinkManager exists at this moment. A
        /// model built without a link manager therefore never hears DataUpdated or FailedGetData
        /// through this path.
        /// </summary>
        public CGetDiagnosticsModel(ISynchronizeInvoke synchObject)
        {
            m_worker = new BackgroundWorker();
            m_worker.DoWork += new DoWorkEventHandler(DoWork);
            m_worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(RunWorkerCompleted);
            // Progress and cancellation are enabled on the worker. DoWork only calls CancelAsync
            // after storing its result and never sets e.Cancel, so RunWorkerCompleted can still
            // read e.Result.
            m_worker.WorkerReportsProgress = true;
            m_worker.WorkerSupportsCancellation = true;

            m_synchObject = synchObject;
            this.AddEvents();

            m_ActiveAlarmsData = new StringBuilder();
        }

        #endregion

        #region private methods

        /// <summary>
        /// Builds the workstation section from one SystemInfo.SysInfo snapshot. It covers
        /// application data, regional formats, process memory, data-file versions, referenced
        /// assemblies, OS and hardware, drives and IP addresses. Any exception is logged and the
        /// text built up to that point is still returned. A failing property therefore shortens the
        /// section instead of failing the step.
        /// </summary>
        private StringBuilder CollectSystemData()
        {
            StringBuilder outText = new StringBuilder();

            try
            {
                // Every property read below goes through this one instance, and none of the reads
                // is guarded on its own, so the first one that throws ends the section.
                SystemInfo.SysInfo SysInfo = new SystemInfo.SysInfo();

                outText.Append(GlobalResource.frmInventoryMsg_SysData).Append(this.NL);
                outText.Append(GlobalResource.genDateTime + ": ").Append(DateTime.Now).Append(Environment.NewLine);

                outText.Append(GlobalResource.frmInventoryMsg_NMSInfo + " ").Append(Environment.NewLine);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_Company + ": ").Append(GlobalConsts.WmuxCompany).Append(Environment.NewLine);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_ProductName + ": ").Append(GlobalConsts.SeltaVelName).Append(Environment.NewLine);
                // The version entry ends with a space instead of NL, so the path entry continues
                // on the same line after a tab.
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_Version + ": ").Append(SysInfo.PRODVersion.ToString()).Append(" ");
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_Path + ": ").Append(SysInfo.PRODPath.ToString()).Append(NL);

                outText.Append(T).Append(GlobalResource.frmInventoryMsg_Culture + ": ").Append(SysInfo.OSCulture).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_LongDate + ": ").Append(SysInfo.OSLongDate).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_ShortDate + ": ").Append(SysInfo.OSShortDate).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_ShortTime + ": ").Append(SysInfo.OSShortTime).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_NumSeparator + ": ").Append(SysInfo.OSNumberSeparator).Append(NL);

                outText.Append(T).Append(GlobalResource.frmInventoryMsg_ProcessDetails + ": ").Append(NL);

                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_WorkingSet + ": ").Append(SysInfo.MEMWorkingSet.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_MaxWorkingSet + ": ").Append(SysInfo.MEMMaxWorkingSet.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_MinWorkingSet + ": ").Append(SysInfo.MEMMinWorkingSet.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_VirtualMemorySize + ": ").Append(SysInfo.MEMVirtualMemorySize.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_PeakVirtualMemorySize + ": ").Append(SysInfo.MEMPeakVirtualMemorySize.ToString()).Append(NL);

                outText.Append(NL);
                outText.Append(GlobalResource.frmInventoryMsg_UsedFiles).Append(NL);
                outText.Append(T).Append("Info.DAT").Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_Date + ": ").Append(GlobalConsts.m_Info.VersionDate).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_Version + ": ").Append(GlobalConsts.m_Info.Version).Append(NL);
                outText.Append(T).Append("Manager.DAT").Append(NL);
                // CollectReferences writes the referenced-assembly names straight into this same
                // builder, one tab-indented line each, under this heading.
                outText.Append(GlobalResource.frmInventoryMsg_References + ": ").Append(NL);
                this.CollectReferences(outText);

                outText.Append(NL);
                outText.Append(GlobalResource.frmInventoryMsg_WorkstationInfo).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_OsName + ": ").Append(SysInfo.OSName.ToString()).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_OSVersion + ": ").Append(SysInfo.OSVersion).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_MachineName + ": ").Append(SysInfo.WSMachineName).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_UserDomainName + ": ").Append(SysInfo.WSUserDomainName).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_UserName + ": ").Append(SysInfo.WSUserName).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_ServicePack + ": ").Append(SysInfo.OSServicePack).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_ProductType + ": ").Append(SysInfo.OSProductType).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_PCInformation + ": ").Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_Manufacturer + ": ").Append(SysInfo.PCManufacturer.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_Model + ": ").Append(SysInfo.PCModel.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_SystemType + ": ").Append(SysInfo.PCSystemType.ToString()).Append(NL);
                outText.Append(DT).Append(GlobalResource.frmInventoryMsg_TotalPhysicalMemory + ": ").Append(SysInfo.PCTotalPhysicalMemory.ToString()).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_Drives + ": ").Append(NL);

                // Drives are listed only when Load reports success; otherwise the drives heading
                // is left with nothing under it.
                if (SysInfo.DiskColl.Load())
                {
                    foreach (SystemInfo.DiskCollection.LogicalDriveInfo ldi in SysInfo.DiskColl)
                    {
                        outText.Append(DT).Append(ldi.Name.ToString()).Append(": ").Append(NL);
                        // Format "d" writes the free space and size as plain digits without group
                        // separators, for example 1048576 rather than 1,048,576.
                        outText.Append(DT).Append(T).Append(GlobalResource.frmInventoryMsg_FreeSpace + ": ").Append(ldi.FreeSpace.ToString("d")).Append(NL);
                        outText.Append(DT).Append(T).Append(GlobalResource.frmInventoryMsg_Size + ": ").Append(ldi.Size.ToString("d")).Append(NL);
                    }
                }

                outText.Append(NL);
                outText.Append(GlobalResource.frmInventoryMsg_IPAddressList + ": ").Append(NL);
                outText.Append(SysInfo.IPAddressList).Append(NL);
                outText.Append(NL);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return outText;
        }

        /// <summary>
        /// Lists the full names of the assemblies referenced by the assembly that contains this
        /// class, as returned by GetExecutingAssembly. The names come from metadata, so an assembly
        /// appears even if it was never loaded. Failures are logged and keep the lines already
        /// appended.
        /// </summary>
        private void CollectReferences(StringBuilder outText)
        {
            try
            {
                var executingAssembly = Assembly.GetExecutingAssembly();
                AssemblyName[] referencedAssemblies = executingAssembly.GetReferencedAssemblies();

                foreach (AssemblyName ar in referencedAssemblies)
                {
                    outText.Append('\t').Append(ar.FullName).Append(Environment.NewLine);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Builds the link summary: SSID, services, frequency, band or product, rate, channel
        /// bandwidth from GetCBW, connection state from ConvertLinkStatus, optional antenna mode,
        /// distance and transmit ratio. It returns an empty builder if cancellation was requested
        /// before it began. Exceptions are logged and the partial text is returned.
        /// </summary>
        private StringBuilder CollectLinkData()
        {
            StringBuilder outText = new StringBuilder();

            try
            {
                if (m_Cancel)
                {
                    return outText;
                }

                outText.Append(GlobalResource.frmInventoryMsg_LinkInfo).Append(this.NL);
                outText.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblSSID + " ").Append(Link.LinkManager.BasicDataObj.Details.SSID).Append(NL);
                outText.Append(T).Append(GlobalResource.CPagePanelServicesTxt_lblServices + ": ").Append(Link.LinkManager.BasicDataObj.Details.Trunks).Append(NL);
                outText.Append(T).Append(GlobalResource.frmInventoryMsg_Frequency + ": ").Append(Link.LinkManager.BasicDataObj.Details.Freq).Append(NL);

                // Band text is shown only for combo products whose ComboInfoList has an entry for
                // the current sub-band. Every other case, including a null list, prints the
                // product inventory name instead.
                if ((Link.LocalProductId.ComboProductsSupported) &&
                    (Link.LocalSiteReflector.ComboInfoList != null) &&
                    (Link.LocalSiteReflector.ComboInfoList.ContainsKey(Link.LocalSiteReflector.SwitchSubBand)))
                {
                    string occupiedBandwidth = WmuxDALCommon.BLMethods.GetOccupiedBandwidth(Link.LocalSiteReflector.CurrentChannelBandwidths.OccupiedBwRange, Link.LocalSiteReflector.ComboInfoList[Link.LocalSiteReflector.SwitchSubBand].Description);
                    outText.Append(T).Append(GlobalResource.frmInventoryMsg_Band + ": ").Append(occupiedBandwidth).Append(NL);
                }
                else
                {
                    outText.Append(T).Append(GlobalResource.frmInventoryMsg_Product + ": ").Append(Link.LocalProductId.InventoryName).Append(NL);
                }

                outText.Append(T).Append(GlobalResource.CPagePanelServicesTxt_lblRate + ": ").Append(Link.LinkManager.BasicDataObj.Details.CurrentRate).Append(NL);
                outText.Append(T).Append(GlobalResource.frmMDITxt_lblCBWDescription + ": ").Append(GetCBW()).Append(NL);
                outText.Append(T).Append(GlobalResource.frmMDITxt_ConnectionMode + " ");
                // ConvertLinkStatus may read the remote product id for the two compatibility
                // states, so this line depends on that object too.
                outText.Append(ConvertLinkStatus(Link.LinkManager.BasicDataObj.Details.LinkStatus)).Append(NL);

                if (Link.LocalProductId.DiversitySupported)
                {
                    outText.Append(T).Append(GlobalResource.CPagePanelAntennaGain2000Txt_grpAntTxMode + ": ").Append(Link.LocalSiteReflector.AntennaParamsObj.AntennaTxModeDisplay).Append(NL);
                }

                // Distance is taken from the master site's LinkDistance. For 12345 it gives
                // 12345/1000 = 12.345, rounded to 12.3, then 0.625 × 12.3 = 7.6875, rounded to
                // 7.7. It prints as 12.3 and 7.7, each followed by its unit constant.
                if (Link.LinkManager.LinkAvailable)
                {
                    string distance           = null;
                    int localSiteDistance     = 0;
                    decimal distanceInKM      = 0;
                    decimal distanceInMiles   = 0;

                    localSiteDistance = Link.MasterSiteReflector.LinkDistance;

                    // 1000m is a decimal literal, so the division keeps the fraction instead of
                    // truncating as int division would. Decimal.Round rounds exact midpoints to
                    // even, so 12.25 becomes 12.2.
                    distanceInKM = Decimal.Round((localSiteDistance / 1000m), 1);
                    distanceInMiles = Decimal.Round(((decimal)0.62500 * distanceInKM), 1);

                    distance = distanceInKM + WmuxCommonCS.GlobalConsts.LINK_DISTANCE_UNITS_KM + " / " + distanceInMiles + WmuxCommonCS.GlobalConsts.LINK_DISTANCE_UNITS_MILES;
                    outText.Append(T).Append(GlobalResource.CPagePanelServicesTxt_lblDistance + ": ").Append(distance).Append(NL);
                }

                // With the link up, the transmit ratio is read from the master site. With it down,
                // the ratio is shown only when the local site itself has master community type 101
                // and supports ATDD.
                if (Link.LinkManager.LinkAvailable)
                {
                    if (Link.MasterProductId.AtddSupported)
                    {
                        outText.Append(T).Append(GlobalResource.ctlRadioInterfaceTxt_lblTxRatioF + ": ").Append(Link.MasterSiteReflector.AtddMasterObj.DesiredRealDisplayValue).Append(NL);
                    }
                }
                else
                {
                    if (WmuxCommonCS.GlobalConsts.eCommunityType.eCommunityType_101 == Link.LocalSiteReflector.MasterCommunityType)
                    {
                        if (Link.LocalProductId.AtddSupported)
                        {
                            outText.Append(T).Append(GlobalResource.ctlRadioInterfaceTxt_lblTxRatioF + ": ").Append(Link.LocalSiteReflector.AtddMasterObj.DesiredRealDisplayValue).Append(NL);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return outText;
        }

        /// <summary>
        /// Renders one site's history events as a tab-separated table, with a title line naming the
        /// site and a header row. A null reflector or a null event list gives an empty builder.
        /// Cancellation between rows returns the rows written so far. Rows are numbered from 1 in
        /// list order, not by the trap's own index.
        /// </summary>
        private StringBuilder CollectHistoryEvents(CODUReflectionObj p_siteReflector)
        {
            StringBuilder outText = new StringBuilder();
            try
            {
                int indexCounter = 1;
                string interfaceValue = String.Empty;
                string rebootedTimeValue = String.Empty;

                if ((null == p_siteReflector) || (null == p_siteReflector.HistoryEventsList))
                {
                    return outText;
                }
                outText.Append(GlobalResource.frmHistoryEventsTitle + " - " + GlobalResource.genTxt_btnSite + " " + p_siteReflector.Name).Append(NL);
                outText.Append(GlobalResource.frmHistoryEventsTxt_colIndex).Append(T).Append(GlobalResource.genDateTime).Append(T).Append(GlobalResource.frmHistoryEventsTxt_colDescription).Append(T).Append(GlobalResource.frmHistoryEventsTxt_colInterface).Append(T).Append(GlobalResource.frmHistoryEventsTxt_colSeverity).Append(NL);

                foreach (STrap trap in p_siteReflector.HistoryEventsList)
                {
                    if (m_Cancel)
                    {
                        return outText;
                    }

                    try
                    {
                        // Event times are formatted against the site's reboot time. If formatting
                        // throws, rebootedTimeValue keeps the previous row's text, or the empty
                        // string for the first row.
                        rebootedTimeValue = GlobalMethods.GetDateTimeStrNew(trap.Time, p_siteReflector.RebootTime);
                    }
                    catch
                    {
                        // Do nothing
                    }

                    // Index 65535 is never looked up. That index, and any index missing from
                    // InterfacesTable, leaves the interface column empty.
                    if ((65535 != trap.Index) && (p_siteReflector.InterfacesTable.ContainsKey(trap.Index)))
                    {
                        interfaceValue = p_siteReflector.InterfacesTable[trap.Index];
                    }
                    else
                    {
                        interfaceValue = String.Empty;
                    }

                    // Each row ends with a tab before the line break, so every data row carries
                    // one more separator than the header row.
                    outText.Append(indexCounter.ToString()).Append(T);
                    outText.Append(rebootedTimeValue).Append(T);
                    outText.Append(trap.Text).Append(T);
                    outText.Append(interfaceValue).Append(T);
                    outText.Append(trap.Severity.ToString()).Append(T);
                    outText.Append(NL);
                    indexCounter++;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return outText;
        }

        /// <summary>
        /// Wraps the logger's text under an events-log heading. OperationCancelled is handed to
        /// RetrieveData as a callback, so the logger can both poll the shared cancel flag and force
        /// it. Unlike most collectors it returns null on an exception, which RunWorkerCompleted
        /// treats as nothing to append.
        /// </summary>
        private StringBuilder CollectFormLoggerData()
        {
            try
            {
                StringBuilder outText = new StringBuilder();

                if ((m_Cancel) || (null == m_frmLogger))
                {
                    return outText;
                }
                // Events Logs
                outText.Append(GlobalResource.frmInventoryMsg_EventsLog).Append(NL);
                outText.Append(m_frmLogger.RetrieveData(OperationCancelled));
                outText.Append(NL);

                return outText;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Builds the configuration of the local site and, when the link is available, the remote
        /// site, each through CollectBLValues. The remote is treated as master exactly when the
        /// local is not. A site block of length zero makes the whole method return null, and
        /// RunWorkerCompleted passes that null to the controller as the section data.
        /// </summary>
        private StringBuilder CollectSitesData()
        {
            StringBuilder outText = new StringBuilder();

            // Computed outside the try, so an exception here leaves the method and is caught and
            // logged by DoWork. In that case no result is stored and the controller gets no reply
            // for the step.
            bool isMaster = WmuxCommonCS.GlobalConsts.eCommunityType.eCommunityType_101 == Link.LinkManager.MasterCommunityType;

            try
            {
                // Local
                StringBuilder tmpText = this.CollectBLValues(isMaster, Link.LocalSiteReflector, Link.LocalMonitor,
                                                             Link.LocalProductId);
                // An empty block occurs when Link.LinkManager is null or the title line could not
                // be built, for example with a null reflector. A block that failed partway is not
                // empty and is kept.
                if (0 == tmpText.Length)
                {
                    return null;
                }
                outText.Append(tmpText).Append(NL);

                if (Link.LinkManager.LinkAvailable)
                {
                    // Remote
                    tmpText = this.CollectBLValues(!isMaster, Link.RemoteSiteReflector, Link.RemoteMonitor, Link.RemoteProductId);
                    if (0 == tmpText.Length)
                    {
                        return null;
                    }
                    outText.Append(tmpText);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return outText;
        }

        /// <summary>
        /// Writes one site's full configuration by calling the page collectors in a fixed order
        /// into the same builder. The order is system, radio, sync-loss threshold, HSS, management,
        /// inventory, security, date and time, Ethernet, TDM, external alarms, operations, ring and
        /// QoS. An exception in a collector without its own try stops the remaining pages; it is
        /// logged and the text so far is returned.
        /// </summary>
        private StringBuilder CollectBLValues(bool p_isMaster, CODUReflectionObj p_siteReflector,
                                              CMonitorReflectionObj p_monitorReflector, CProductID p_productID)
        {
            StringBuilder outText = new StringBuilder();

            try
            {
                // With no link manager the block stays empty, which in turn makes CollectSitesData
                // return null.
                if (Link.LinkManager == null)
                {
                    return outText;
                }

                string sSite = GlobalResource.frmCnfgMilRTTitle + " - " + p_siteReflector.Name;
                outText.Append(sSite).Append(NL);

                // ----------------------------- System -----------------------------

                SystemPageCollect(p_siteReflector, outText);

                // ----------------------------- Radio -----------------------------

                AirPageCollect(p_isMaster, p_siteReflector, p_productID, outText);

                // ------------------ Synchronization Lost Threshold --------------

                if (p_productID.OduSyncLossSupported)
                {
                    AddSyncThresholdData(p_siteReflector, outText);
                }

                // ----------------------------- High Speed Sync --------------------------

                HssPageCollect(p_siteReflector, p_productID, outText);

                // ----------------------------- Management -------------------------

                ManagementPageCollect(p_siteReflector, p_monitorReflector, p_productID, outText);

                // ----------------------------- Inventory -------------------------

                InventoryPageCollect(p_siteReflector, p_productID, outText);

                // ----------------------------- Security -------------------------

                SecurityPageCollect(p_siteReflector, p_productID, outText);

                // ----------------------- Date / Time ----------------------------

                DateTimePageCollect(p_siteReflector, outText);

                // ---------------------------- Ethernet ---------------------------

                EthernetPageCollect(p_siteReflector, p_productID, outText);

                // ---------------------------- TDM Services ---------------------------

                TdmServicesPageCollect(p_siteReflector, p_productID, outText);

                // --------------------------- External Alarms -------------------------

                ExternalAlarmsPageCollect(p_siteReflector, outText);

                // --------------------------- Advanced Operations -------------------------

                OperationsPageCollect(p_siteReflector, p_productID, outText);

                // ---------------------- Link Restoration ------------------------

                if ((null != p_siteReflector.RingObj) && (p_siteReflector.RingObj.Supported))
                {
                    RingDataCollect(p_siteReflector, outText);
                }

                // ---------------------------- QoS --------------------------

                if (p_productID.QoSSupported)
                {
                   QoSDataCollect(p_siteReflector, outText);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return outText;
        }

        /// <summary>
        /// Samples ten monitor rows one interval apart, under a title and a column header, so the
        /// run takes about ten times m_monitorInterval. It returns an empty builder when cancelled
        /// or when the link is unavailable, and checks cancellation before each row, keeping the
        /// rows already taken. It returns null on an exception.
        /// </summary>
        private StringBuilder CollectMonitorData()
        {
            StringBuilder outText = new StringBuilder();
            IMonitorDataCollectorModel colectorModel = new CMonitorDataCollectorModel();

            try
            {
                if (m_Cancel)
                {
                    return outText;
                }

                if ((null == Link.LinkManager) || (!Link.LinkManager.LinkAvailable))
                {
                    return outText;
                }

                outText.Append(GlobalResource.ctlMonitorMsg_Monitoring).Append(NL).Append(colectorModel.GetMonitorTitle()).Append(NL);

                // The sleep runs on the worker thread. The single worker stays busy for the whole
                // run, so other section requests made meanwhile are dropped.
                for (int i = 0; i < 10; i++)
                {
                    if (m_Cancel)
                    {
                        return outText;
                    }
                    outText.Append(colectorModel.CollectOneRowMonitor());
                    outText.Append(Environment.NewLine);

                    System.Threading.Thread.Sleep(m_monitorInterval);
                }
                return outText;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return null;
            }
        }

        /// <summary>
        /// Runs on the worker only to start the asynchronous PM request. The data arrives later in
        /// PM_ResponsePMPacketsHandler, which is why RunWorkerCompleted ignores the ePM step and
        /// this method returns an empty builder. m_pmModel must already be set by PMDataRequested.
        /// </summary>
        private StringBuilder CollectPM()
        {
            if (!m_Cancel)
            {
                m_pmModel.RequestRetrieveData(this.OperationCancelled);
            }
            return new StringBuilder();
        }

        /// <summary>
        /// Starts the asynchronous alarm-table read for community 101 and returns an empty builder.
        /// TableAsynchResponse produces the real result, so RunWorkerCompleted ignores the eAA
        /// step.
        /// </summary>
        private StringBuilder CollectActiveAlarms()
        {
            if (!m_Cancel)
            {
                m_AAModel.GetActiveAlarmsTableAsynch(WmuxCommonCS.GlobalConsts.eCommunityType.eCommunityType_101);
            }
            return new StringBuilder();
        }

        /// <summary>
        /// Builds two tab-separated tables from the master site's HSS state: the associated EHSC
        /// table and the HSS discovery table, each under a generated header. The HSS state writes
        /// its own rows into the builder. Nothing here catches exceptions; DoWork logs a failure
        /// and then no result reaches the controller.
        /// </summary>
        private StringBuilder CollectHssEthDiscoveryTable()
        {
            var outText = new StringBuilder();

            outText.Append("Table of associated EHSCs").
                Append(Environment.NewLine).
                Append(EthernetHsc.GenerateHeader("\t"));

            Link.MasterSiteReflector.HSSState.HssEthMonitorTableData(outText);
            outText.Append(Environment.NewLine);
            outText.Append("HSS discover table ").
                Append(Environment.NewLine).
                Append(HssDiscoveryItem.GenerateHeader("\t"));

            Link.MasterSiteReflector.HSSState.HssEthDiscoveryTableData(outText);
            outText.Append(Environment.NewLine);

            return outText;
        }

        /// <summary>
        /// Writes the advanced-operations heading and, when the product supports it, the IDU
        /// detection mode. The mode is printed as the name of the eIDUDetectionMode value that the
        /// raw number casts to.
        /// </summary>
        private void OperationsPageCollect(CODUReflectionObj site, CProductID productID, StringBuilder sb)
        {
            sb.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpAdvOperations).Append(NL);

            if (productID.IDUDetectionModeSupported)
            {
                sb.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_grpIDUDetectionMode).Append(T).Append((GlobalConsts.eIDUDetectionMode)site.IDUDetectionMode).Append(NL);
            }
        }

        /// <summary>
        /// Writes the count of external alarm inputs, a header row, then one row per input with
        /// current status, admin state and input text.
        /// </summary>
        private void ExternalAlarmsPageCollect(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpAdvExtAlarms).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_grpEAI).Append(T).Append(" " + p_siteReflector.SiteConfig.NumOfExtAlarms.ToString()).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblEAIPorts).Append(T).Append(GlobalResource.ctlTDMService1800Txt_rbtnCurrent).Append(T).Append(GlobalResource.LinkWizTxt_lblTMCCDesiredTitle).Append(T)
                .Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblEAIText).Append(NL);

            if (p_siteReflector.SiteConfig.NumOfExtAlarms > 0)
            {
                string curPort = String.Empty;

                // Inputs are numbered from 1, and ExtAlarmsInStates is indexed with the same
                // number, so it needs entries 1 to NumOfExtAlarms. Only inputs 1 to 4 have labels;
                // for a higher number curPort keeps the label of input 4.
                for (int i = 1; i <= p_siteReflector.SiteConfig.NumOfExtAlarms; i++)
                {
                    switch (i)
                    {
                        case 1:
                            curPort = GlobalResource.frmCnfgMilRTTxt_lblEAIInput1;
                            break;
                        case 2:
                            curPort = GlobalResource.frmCnfgMilRTTxt_lblEAIInput2;
                            break;
                        case 3:
                            curPort = GlobalResource.frmCnfgMilRTTxt_lblEAIInput3;
                            break;
                        case 4:
                            curPort = GlobalResource.frmCnfgMilRTTxt_lblEAIInput4;
                            break;
                    }

                    l_builder.Append(T).Append("  " + curPort).Append(T).Append(GlobalMethods.getEAIStatusByEnum((GlobalConsts.eEAIStatus)p_siteReflector.SiteConfig.ExtAlarmsInStates[i].Status)).Append(T)
                                    .Append(GlobalMethods.getEAIAdminStateByEnum((GlobalConsts.eAdminState)p_siteReflector.SiteConfig.ExtAlarmsInStates[i].AdminState)).Append(T).Append(p_siteReflector.SiteConfig.ExtAlarmsInStates[i].InpuText).Append(NL);
                }
            }
        }

        /// <summary>
        /// Writes the TDM services heading, then the OPO status, then the jitter buffer size, then
        /// the Tx clock table. OPO needs product support plus a hot-standby object that exists and
        /// reports Supported. The jitter buffer size needs product support. The Tx clock table
        /// always comes from the local site reflector, even while the remote site's block is being
        /// built.
        /// </summary>
        private void TdmServicesPageCollect(CODUReflectionObj p_siteReflector, CProductID p_productID, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpAdvServices).Append(NL);

            if ((p_productID.OPOSupported) && (p_siteReflector.HotStandbyObj != null) && (p_siteReflector.HotStandbyObj.Supported))
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_OPOParams).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_OPOStatus).Append(T).Append(p_siteReflector.HotStandbyObj.HotStandbyDisplayValue).Append(NL);
            }

            if (p_productID.TDMJBSupported)
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_TdmJitterParams).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_SizeXms).Append(T).Append(p_siteReflector.TDMJBObj.TdmJitterBufferSize).Append(NL);
            }

            CollectTxClockConfiguration(l_builder);
        }

        /// <summary>
        /// Copies the local Tx clock table. When the local site's master community type is 102, it
        /// mirrors each direction in the copy: local-adapts-remote becomes remote-adapts-local, and
        /// the IDU pair likewise. Other states are kept. Working on the copy leaves the reflector's
        /// own table unchanged. A null table writes nothing, not even the heading.
        /// </summary>
        private void CollectTxClockConfiguration(StringBuilder l_builder)
        {
            if (Link.LocalSiteReflector.TXClockTable == null)
            {
                return;
            }

            var txClocktable = Link.LocalSiteReflector.TXClockTable.ToDictionary(pair => pair.Key, pair => pair.Value);

            if (Link.LocalSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.eCommunityType_102)
            {
                // The keys are snapshotted with ToList because values are assigned through the
                // indexer during the loop. On .NET Framework that invalidates an enumerator over
                // the live Keys collection.
                txClocktable.Keys.ToList().ForEach(key =>
                    {
                        switch (txClocktable[key])
                        {
                            case WmuxCommonCS.GlobalConsts.eTXClockStates.eLocalAdaptRemote:
                                txClocktable[key] = WmuxCommonCS.GlobalConsts.eTXClockStates.eRemoteAdaptLocal;
                                break;
                            case WmuxCommonCS.GlobalConsts.eTXClockStates.eRemoteAdaptLocal:
                                txClocktable[key] = WmuxCommonCS.GlobalConsts.eTXClockStates.eLocalAdaptRemote;
                                break;
                            case WmuxCommonCS.GlobalConsts.eTXClockStates.eIduAdaptRemote:
                                txClocktable[key] = WmuxCommonCS.GlobalConsts.eTXClockStates.eRemoteAdaptIdu;
                                break;
                            case WmuxCommonCS.GlobalConsts.eTXClockStates.eRemoteAdaptIdu:
                                txClocktable[key] = WmuxCommonCS.GlobalConsts.eTXClockStates.eIduAdaptRemote;
                                break;
                        }
                    });
            }

            InitTxClockValues(txClocktable, l_builder);
        }

        /// <summary>
        /// Prints one row per trunk, looking entries up by (eTrunkIndices)i for i from 0 to
        /// Count-1, so the keys must be exactly the values 0 to Count-1. A missing key throws
        /// KeyNotFoundException, which is logged and ends the table. States other than the four
        /// mapped ones print the mnuTT label.
        /// </summary>
        private void InitTxClockValues(Dictionary<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> p_TxClockTable, StringBuilder l_builder)
        {
            try
            {
                // Header row
                l_builder.Append(T).Append(" Tx Clock Configuration:").Append(NL);
                l_builder.Append(T).Append("  Trunk Index").Append(T).Append("Configuration").Append(NL);

                for (var i = 0; i < p_TxClockTable.Count; i++)
                {
                    string comboValue = GlobalResource.CPagePanelTDMParametersTxt_mnuTT;
                    switch (p_TxClockTable[(GlobalConsts.eTrunkIndices)i])
                    {
                        case GlobalConsts.eTXClockStates.eLocalAdaptRemote:
                            comboValue = GlobalResource.CPagePanelTDMParametersTxt_mnuLR;
                            break;
                        case GlobalConsts.eTXClockStates.eRemoteAdaptLocal:
                            comboValue = GlobalResource.CPagePanelTDMParametersTxt_mnuRL;
                            break;
                        case GlobalConsts.eTXClockStates.eIduAdaptRemote:
                            comboValue = GlobalResource.CPagePanelTDMParametersTxt_mnuIR;
                            break;
                        case GlobalConsts.eTXClockStates.eRemoteAdaptIdu:
                            comboValue = GlobalResource.CPagePanelTDMParametersTxt_mnuRI;
                            break;
                    }

                    // Rows are numbered from 1, so key 0 prints as trunk 1 and key 3 as trunk 4.
                    l_builder.Append(T).Append(("  " + (i + 1))).Append(T).Append(T).Append(comboValue).Append(NL);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the Ethernet block: ODU hub or bridge mode, aging time, port count, a port table
        /// and the MIR rate. Then come the VLAN tagging, membership, port connection and ODU VLAN
        /// blocks, each only when its object is not null. The CRC column appears in the header and
        /// rows only when the product supports ODU sync loss.
        /// </summary>
        private void EthernetPageCollect(CODUReflectionObj p_siteReflector, CProductID p_productID, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpAdvEthernet).Append(NL);

            // Any mode other than Hub or Bria prints "--" in place of a mode name.
            if (p_siteReflector.HubBridgeMode == GlobalConsts.eOduBridgeMode.Hub)
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblOduHubMode).Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_optODUModeHub).Append(NL);
            }
            else if (p_siteReflector.HubBridgeMode == GlobalConsts.eOduBridgeMode.Bria)
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblOduHubMode).Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_optODUModeBridge).Append(NL);
            }
            else
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblOduHubMode).Append(T).Append(" --").Append(NL);
            }

            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblAgingTime).Append(T).Append(" " + p_siteReflector.SiteConfig.AgingTime.ToString()).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.ctlTDMService1800Msg_Ports).Append(T).Append(" " + p_siteReflector.SiteConfig.NumOfLanPorts.ToString()).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_ColumnHeader4).Append(T).Append(GlobalResource.ctlTDMService1800Txt_rbtnCurrent).Append(T).Append(T).Append(GlobalResource.LinkWizTxt_lblTMCCDesiredTitle).Append(T)
                .Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblRthPL4);

            if (p_productID.OduSyncLossSupported)
            {
                l_builder.Append(T).Append(T).Append(GlobalResource.crcErrors).Append(NL);
            }
            else
            {
                l_builder.Append(NL);
            }

            // The first table row uses EthPortStates[1]. With ODU sync-loss support it also shows
            // the ODU cable CRC count, and the IDU cable CRC count when LAN ports exist.
            if (p_siteReflector.SiteConfig.EthPortStates != null)
            {
                l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblPort3).Append(T).Append(GlobalMethods.CEMCurStatusNameByEnum((GlobalConsts.eLanCurrentStatus)(p_siteReflector.SiteConfig.EthPortStates[1].OperState))).Append(T)
                                .Append(GlobalMethods.CEMDesStatusNameByEnum((GlobalConsts.eLanDesiredStatus)(p_siteReflector.SiteConfig.EthPortStates[1].AdminState))).Append(T).Append(GlobalMethods.CEMDesFAStatusByEnum((GlobalConsts.eLanFAStatus)(p_siteReflector.SiteConfig.EthPortStates[1].FailureAction)));

                if (p_productID.OduSyncLossSupported)
                {
                    if (p_siteReflector.SiteConfig.NumOfLanPorts > 0)
                    {
                        l_builder.Append(T).Append(GlobalResource.oduCrcErrorsOduPort).Append(":").Append(" ").Append(p_siteReflector.CrcData.OduCableCrcErrors).Append(T)
                                       .Append(GlobalResource.iduCrcErrorsOduPort).Append(":").Append(" ").Append(p_siteReflector.CrcData.IduCableCrcErrors).Append(NL);
                    }
                    else
                    {
                        l_builder.Append(T).Append(GlobalResource.oduCrcErrorsOduPort).Append(":").Append(" ").Append(p_siteReflector.CrcData.OduCableCrcErrors).Append(NL);
                    }
                }
                else
                {
                    l_builder.Append(NL);
                }
            }

            if (p_siteReflector.SiteConfig.NumOfLanPorts > 0)
            {
                string curPort = string.Empty;
                int curPortCrcErrors = 0;

                // LAN ports 1 and 2 read EthPortStates[2] and [3], one past their own number,
                // since entry 1 was used for the row above. Only numbers 1 and 2 have labels and
                // CRC sources; a higher number reuses the previous ones. A CRC count of zero or
                // below leaves the column blank.
                for (int i = 1; i <= p_siteReflector.SiteConfig.NumOfLanPorts; i++)
                {
                    if (i == 1)
                    {
                        curPort = GlobalResource.frmCnfgMilRTTxt_lblPort1;
                        if (p_productID.OduSyncLossSupported)
                        {
                            curPortCrcErrors = p_siteReflector.CrcData.Lan1CrcErrors;
                        }
                    }
                    else if (i == 2)
                    {
                        curPort = GlobalResource.frmCnfgMilRTTxt_lblPort2;
                        if (p_productID.OduSyncLossSupported)
                        {
                            curPortCrcErrors = p_siteReflector.CrcData.Lan2CrcErrors;
                        }
                    }

                        l_builder.Append(T).Append("  " + curPort).Append(T).Append(GlobalMethods.CEMCurStatusNameByEnum((GlobalConsts.eLanCurrentStatus)(p_siteReflector.SiteConfig.EthPortStates[i + 1].OperState))).Append(T)
                                    .Append(GlobalMethods.CEMDesStatusNameByEnum((GlobalConsts.eLanDesiredStatus)(p_siteReflector.SiteConfig.EthPortStates[i + 1].AdminState))).Append(T).Append(GlobalMethods.CEMDesFAStatusByEnum((GlobalConsts.eLanFAStatus)(p_siteReflector.SiteConfig.EthPortStates[i + 1].FailureAction)));

                        if (curPortCrcErrors > 0)
                        {
                            l_builder.Append(T).Append(curPortCrcErrors).Append(NL);
                        }
                        else
                        {
                            l_builder.Append(NL);
                        }
                    }
            }

            l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_MIR).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_Rate).Append(T).Append(p_siteReflector.MaxEthInfoRate).Append(NL);

            if (p_siteReflector.VLANTaggingObj != null)
            {
                AddVlanTaggingData(p_siteReflector, l_builder);
            }

            // Membership and port-connection data are both written only when VlanMembershipConfig
            // is set; the port-connection text does not have its own null check here.
            if (p_siteReflector.VlanMembershipConfig != null)
            {
                AddVlanMembershipData(p_siteReflector, l_builder);
                AddPortConnectionData(p_siteReflector, l_builder);
            }

            if (p_siteReflector.OduVlanconfigurations != null)
            {
                AddOduVlanData(p_siteReflector, l_builder);
            }
        }

        /// <summary>
        /// Appends the port-connection configuration text under its heading. Any exception is
        /// logged and leaves the lines already written.
        /// </summary>
        private void AddPortConnectionData(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmSitePortConnectionsButtonText).Append(NL);
                l_builder.Append(T).Append(T).Append(p_siteReflector.PortConnectionsConfiguration).Append(NL);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes one line per membership entry with its VLAN id and the LAN1, LAN2 and SFP values.
        /// Then it writes three lines listing the untagged handling, tag VLAN id and tag priority
        /// values, one tab-separated value per entry. An exception is logged and keeps the lines
        /// already written.
        /// </summary>
        private void AddVlanMembershipData(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(" " + GlobalResource.IduVlanMembershipModeName).Append(NL);
                p_siteReflector.VlanMembershipConfig.MembershipPorts.ForEach(a =>
                {
                    l_builder.Append(DT).Append(a.VlanId);
                    l_builder.Append(T).Append(a.Lan1);
                    l_builder.Append(T).Append(a.Lan2);
                    l_builder.Append(T).Append(a.Sfp).Append(NL);
                });
                l_builder.Append(DT).Append("Tag Untagged state:");
                p_siteReflector.VlanMembershipConfig.UntaggedHandle.ForEach(a =>
                {
                    l_builder.Append(T).Append(a);
                });
                l_builder.Append(NL);

                l_builder.Append(DT).Append("Tag Untagged VLAN ID:");
                p_siteReflector.VlanMembershipConfig.TagVlanId.ForEach(a =>
                {
                    l_builder.Append(T).Append(a);
                });
                l_builder.Append(NL);

                l_builder.Append(DT).Append("Tag Untagged VLAN Priority:");
                p_siteReflector.VlanMembershipConfig.TagPriotity.ForEach(a =>
                {
                    l_builder.Append(T).Append(a);
                });
                l_builder.Append(NL);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the ODU ingress and egress VLAN modes. Filtered untagging adds the filter string,
        /// and both tagging egress modes add their VLAN id and priority. A mode not handled by the
        /// switch writes only its label and no line break, so the following text continues on that
        /// line.
        /// </summary>
        private void AddOduVlanData(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(" " + GlobalResource.VlanConfigTitleOdu).Append(NL);
                l_builder.Append(DT).Append(" " + GlobalResource.VLANIngressMode).Append(T);

                switch (p_siteReflector.OduVlanconfigurations.IngressModeConfig)
                {
                    case GlobalConsts.eOduVlanIngressMode.Transparent:
                        l_builder.Append(T).Append(GlobalResource.VLANTransparent).Append(NL);
                        break;
                    case GlobalConsts.eOduVlanIngressMode.UntagAll:
                        l_builder.Append(T).Append(GlobalResource.VLANUnTagAllEgress).Append(NL);
                        break;
                    case GlobalConsts.eOduVlanIngressMode.UntagFilted:
                        l_builder.Append(T).Append(GlobalResource.VLANUnTagFilteredVIDs).Append(T).Append(p_siteReflector.OduVlanconfigurations.IngressFilterString).Append(NL);
                        break;
                }

                l_builder.Append(DT).Append(" " + GlobalResource.VLANEgressMode).Append(T);

                switch (p_siteReflector.OduVlanconfigurations.EgressModeConfig)
                {
                    case GlobalConsts.eOduVlanEgressMode.Transparent:
                        l_builder.Append(DT).Append(GlobalResource.VLANTransparent).Append(NL);
                        break;
                    case GlobalConsts.eOduVlanEgressMode.TagIngress:
                        l_builder.Append(DT).Append(GlobalResource.VLANTagIngress);
                        l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.OduVlanconfigurations.EgressTagVlanId);
                        l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.OduVlanconfigurations.EgressTagPriority).Append(NL);
                        break;
                    case GlobalConsts.eOduVlanEgressMode.ProviderTag:
                        l_builder.Append(T).Append(GlobalResource.VLANProviderTagging);
                        l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.OduVlanconfigurations.EgressProviderTagVlanId);
                        l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.OduVlanconfigurations.EgressProviderTagPriority).Append(NL);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the IDU normal-mode VLAN settings for each of LAN1, LAN2 and SFP that reports
        /// Supported. The provider VLAN id and priority of the WAN entry are always written after
        /// them.
        /// </summary>
        private void AddVlanTaggingData(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(" " + GlobalResource.VlanConfigTitle).Append(NL);
                l_builder.Append(T).Append(" " + GlobalResource.IduVlanNormalModeName).Append(NL);

                if (p_siteReflector.VLANTaggingObj.LAN1.Supported)
                {
                    l_builder.Append(T).Append("  " + GlobalResource.VLANLAN1Label).Append(NL);
                    l_builder.Append(T).Append("  " + GlobalResource.VLANIngressMode).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN1.IngressMode.DisplayValue);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN1.VlanID);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN1.VLANPriority);
                    l_builder.Append(T).Append("  " + GlobalResource.VLANEgressMode).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN1.EgressMode.DisplayValue);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN1.UntaggedVIDs).Append(NL);
                }

                if (p_siteReflector.VLANTaggingObj.LAN2.Supported)
                {
                    l_builder.Append(T).Append("  " + GlobalResource.VLANLAN2Label).Append(NL);
                    l_builder.Append(T).Append("  " + GlobalResource.VLANIngressMode).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN2.IngressMode.DisplayValue);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN2.VlanID);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN2.VLANPriority);
                    l_builder.Append(T).Append("  " + GlobalResource.VLANEgressMode).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN2.EgressMode.DisplayValue);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.LAN2.UntaggedVIDs).Append(NL);
                }

                if (p_siteReflector.VLANTaggingObj.SFP.Supported)
                {
                    l_builder.Append(T).Append("  " + GlobalResource.VLANSFPLabel).Append(NL);
                    l_builder.Append(T).Append("  " + GlobalResource.VLANIngressMode).Append(T).Append(p_siteReflector.VLANTaggingObj.SFP.IngressMode.DisplayValue);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.SFP.VlanID);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.VLANTaggingObj.SFP.VLANPriority);
                    l_builder.Append(T).Append("  " + GlobalResource.VLANEgressMode).Append(T).Append(p_siteReflector.VLANTaggingObj.SFP.EgressMode.DisplayValue);
                    l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.SFP.UntaggedVIDs).Append(NL);
                }

                l_builder.Append(T).Append("  " + GlobalResource.VLANProviderparameters).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANTaggingObj.WAN.VlanID);
                l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.VLANTaggingObj.WAN.VLANPriority).Append(NL);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the NTP server address and the time offset from the site configuration under a
        /// date and time heading.
        /// </summary>
        private void DateTimePageCollect(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.genDateTime).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblNTPAddress).Append(T).Append(" " + p_siteReflector.SiteConfig.NtpServerDt).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblOffset).Append(T).Append(" " + p_siteReflector.SiteConfig.OffsetDt).Append(NL);
        }

        /// <summary>
        /// The whole security block, heading included, is written only for products with link-lock
        /// support.
        /// </summary>
        private void SecurityPageCollect(CODUReflectionObj p_siteReflector, CProductID p_productID, StringBuilder l_builder)
        {
            if (p_productID.LinkLockSupported)
            {
                l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpSecurity).Append(NL);
                l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_grpLinkLock).Append(T).Append(p_siteReflector.LinkLock.ToString()).Append(NL);
            }
        }

        /// <summary>
        /// Writes ODU and IDU inventory. SFP vendor name, part number and version appear only when
        /// the product supports SFP and the site has at least one SFP port; GetSfpParameters
        /// extracts them from SfpProperties.
        /// </summary>
        private void InventoryPageCollect(CODUReflectionObj p_siteReflector, CProductID p_productID, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpInventory).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblPort3).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_Product).Append(T).Append(" " + p_productID.InventoryName).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_HwVer).Append(T).Append(" " + p_siteReflector.ODUObj.ODUHWRevision).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_SwVer).Append(T).Append(" " + p_siteReflector.ODUObj.ODUSWRevision).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_MACAddress).Append(T).Append(" " + p_siteReflector.ODUObj.ODUMacAddress).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_SerialNumber).Append(T).Append(" " + p_siteReflector.ODUObj.ODUSerialNumber).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_AggregateCapacity).Append(T).Append(" " + p_siteReflector.ODUObj.ODUAggregatedCapacity).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.ctlInventoryMsg_IDU).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_Product).Append(T).Append(" " + p_siteReflector.IDUObj.Name).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_HwVer).Append(T).Append(" " + p_siteReflector.IDUObj.IDUHWRevision).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_SwVer).Append(T).Append(" " + p_siteReflector.IDUObj.IDUSWRevision).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_SerialNumber).Append(T).Append(" " + p_siteReflector.IDUObj.IDUSerialNumber).Append(NL);

            if (p_productID.SfpSupported && p_siteReflector.NumOfSfpPorts > 0)
            {
                string vendorName, vendorPN, ver;

                GlobalMethods.GetSfpParameters(p_siteReflector.SfpProperties, out vendorName, out vendorPN, out ver);

                l_builder.Append(T).Append(" " + GlobalResource.frmPerformanceMonitorMsg_SFP).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_VendorName).Append(T).Append(" " + vendorName).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_VendorPn).Append(T).Append(" " + vendorPN).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_Version).Append(T).Append(" " + ver).Append(NL);
            }
        }

        /// <summary>
        /// Writes the IP address, subnet mask and gateway. When the trap-host list is non-empty it
        /// prints exactly ten rows, reading TrapHosts[0] to [9], so such a list must hold at least
        /// ten entries. VLAN id and priority follow when the product supports VLAN.
        /// </summary>
        private void ManagementPageCollect(CODUReflectionObj p_siteReflector, CMonitorReflectionObj p_monitorReflector, CProductID p_productID, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(" " + GlobalResource.frmLoginTxt_lblIP).Append(T).Append(" " + p_siteReflector.IPParamsObj.IPAddress).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSubnetMask).Append(T).Append(" " + p_siteReflector.IPParamsObj.SubnetMask).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblDefaultGateway).Append(T).Append(" " + p_siteReflector.IPParamsObj.DefaultGateway).Append(NL);

            if ((p_siteReflector.IPParamsObj.TrapHosts != null) && (p_siteReflector.IPParamsObj.TrapHosts.Count > 0))
            {
                l_builder.Append(T).Append(" " + GlobalResource.genTrapDestination + ":").Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.genTxt_Index).Append(T).Append(GlobalResource.frmCnfgMilRTTxt_ColumnHeader3).Append(T).Append(T).Append(GlobalResource.frmCnfgMilRTTxt_ColumnHeader4).Append(NL);
                int i = 1;
                int maxIndex = 10;

                for (; i <= maxIndex; i++)
                {
                    l_builder.Append(T).Append(("  " + i)).Append(T).Append(p_siteReflector.IPParamsObj.TrapHosts[i - 1].IP).Append(T).Append(T)
                                    .Append(p_siteReflector.IPParamsObj.TrapHosts[i - 1].Port).Append(NL);
                }
            }

            if (p_productID.VLANSupported)
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_VlanParams).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append(p_siteReflector.VLANIdValue).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append(p_siteReflector.VLANPriorityValue).Append(NL);
            }
        }

        /// <summary>
        /// Writes nothing when the site has no HSS state. The status rows need HSSP2 support; the
        /// HSS-over-Ethernet block needs both product support and hardware that reports it.
        /// </summary>
        private void HssPageCollect(CODUReflectionObj p_siteReflector, CProductID productId, StringBuilder stringBuilder)
        {
            if (p_siteReflector.HSSState != null)
            {
                if (productId.HSSP2Supported)
                {
                    stringBuilder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_HssStatus).Append(NL);
                    stringBuilder.Append(T).
                        Append("  ").
                        Append(GlobalResource.frmCnfgMilRTTxt_lblOperState).
                        Append(T).
                        Append(p_siteReflector.HSSState.CurrentOperatingStateDisplayValue).
                        Append(NL);
                    stringBuilder.Append(T).
                        Append("  ").
                        Append(GlobalResource.CPagePanelHSSTxt_grpHSSCurrentStatus).
                        Append(T).
                        Append(p_siteReflector.HSSState.SynchronizationStatusDisplayValue).
                        Append(NL);
                    stringBuilder.Append(T).
                        Append("  ").
                        Append(GlobalResource.frmInventoryMsg_HssExternalPulses).
                        Append(T).
                        Append(p_siteReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue).
                        Append(NL);

                    // The pulse type's numeric value indexes PulseTypeNames directly, so every
                    // value it can take must be a valid position in that array.
                    int pulseIndex = (int)p_siteReflector.HSSState.ExternalPulseType;
                    string externalPulseType = GlobalConsts.PulseTypeNames[pulseIndex];
                    stringBuilder.Append(T).
                        Append("  ").
                        Append(GlobalResource.frmInventoryMsg_Rfp).
                        Append(T).
                        Append(T).
                        Append(T).
                        Append(externalPulseType).
                        Append(NL);
                }

                if (productId.HssOverTheEthernetSupported &&
                    p_siteReflector.HSSState.IsHssEthSupportedHardware)
                {
                    // The supported and the desired sync protocol both go through this one
                    // converter; the desired value is the one printed as the current protocol.
                    var protocolConverter = new WmuxDALCommon.Converters.HssProtocolsConverter();
                    stringBuilder.Append(T).Append("HSS over Ethernet configuration:").Append(NL).
                                  Append(T).Append("Domain ID").
                                  Append(T).Append(p_siteReflector.HSSState.HssDomainId).Append(NL).
                                  Append(T).Append("Supported Sync Protocol").
                                  Append(T).Append(protocolConverter.Convert(p_siteReflector.HSSState.SupportedSyncProto, null, null, null)).Append(NL).
                                  Append(T).Append("Current Sync Protocol").
                                  Append(T).Append(protocolConverter.Convert(p_siteReflector.HSSState.DesiredSyncProto, null, null, null)).Append(NL).
                                  Append(T).Append(GlobalResource.ctlHSSStatusListMsg_EthernetSynchronization).
                                  Append(T).Append(p_siteReflector.HSSState.EthernetSyncStatusDisplayValue).Append(NL).
                                  Append(T).Append("HSS VLAN ID").
                                  Append(T).Append(p_siteReflector.HSSState.HssVlanId).Append(NL).
                                  Append(T).Append("HSS VLAN Priority").
                                  Append(T).Append(p_siteReflector.HSSState.HssVlanPriority).Append(NL);

                    stringBuilder.Append(NL);
                }
            }
        }

        /// <summary>
        /// Writes radio settings: SSID, current and desired Tx power, antenna gain and feeder loss,
        /// antenna type and connection, channel, bandwidth and the master flag. The SSID comes from
        /// Link.BasicDataObj, so both site blocks show the same one. Antenna gain and feeder loss
        /// need a product whose antenna gain is supported, external and active. Antenna type and
        /// connection appear only on WCT2KA links.
        /// </summary>
        private void AirPageCollect(bool p_isMaster, CODUReflectionObj p_siteReflector, CProductID p_productID, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.frmPMDialogTxt_grpAir).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSSID).Append(T).Append(" " + Link.BasicDataObj.Details.SSID).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_TxPowerParams).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_CurrentTXPower).Append(T).Append(p_siteReflector.TxPowerCurrentValue).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_DesiredTXPower).Append(T).Append(p_siteReflector.TxPowerValue).Append(NL);

            if (p_productID.AntennaGainSupported && p_productID.AntennaGainExternal && p_productID.AntennaGainActive)
            {
                l_builder.Append(T).Append("  " + GlobalResource.ctlAntennaGainTxt_lblAntennaGain).Append(T).Append(p_siteReflector.AntennaParamsObj.AntennaGain).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.ctlAntennaGainTxt_lblFeederLosses).Append(T).Append(p_siteReflector.AntennaParamsObj.FeederLoss).Append(NL);
            }

            if (Link.LinkType == GlobalConsts.eProjectType.WCT2KA)
            {
                l_builder.Append(T).Append("  " + GlobalResource.genTxtAntennaType).Append(T).Append(p_siteReflector.AntennaParamsObj.AntennaTypeDisplay).Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.genTxtAntennaConType).Append(T).Append(p_siteReflector.AntennaParamsObj.AntennaConnectionType).Append(NL);
            }

            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblChannel).Append(T.ToString() + p_siteReflector.CurrentAirFrequency.ToString()).Append(NL);
            // Uses int division, so 20000 prints as 20 and 2500 as 2.
            int tmpCPW = p_siteReflector.CurrentChannelBandwidthValue / 1000;
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblCBWName).Append(T.ToString() +
                                       Convert.ToString(tmpCPW)).Append(NL);
            // The bool prints through its ToString, so the line reads True or False.
            l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_Master).Append(T).Append(p_isMaster).Append(NL);
        }

        /// <summary>
        /// Writes the system name, description, object id, contact, uptime and location. Uptime is
        /// formatted by UpTimeConverter from the raw SysUptime value.
        /// </summary>
        private void SystemPageCollect(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.LinkWizTxt_wpSystemHeading).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysName).Append(T).Append(p_siteReflector.SiteConfig.SysName).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysDescription).Append(T).Append(p_siteReflector.SiteConfig.SysDescription).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysObjectID).Append(T).Append(p_siteReflector.SysObejctId).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysContact).Append(T).Append(p_siteReflector.SiteConfig.SysContact).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysUpTime).Append(T).Append(new UpTimeConverter().Convert(p_siteReflector.SiteConfig.SysUptime, null, null, null).ToString()).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.ctlRadioInterfaceTxt_lblTitleLocation).Append(T).Append(p_siteReflector.Name).Append(NL);
        }

        /// <summary>
        /// Writes the ring link mode, the ring ids, and the two ring timing values. Called only
        /// when the ring object exists and reports Supported; exceptions are logged.
        /// </summary>
        private void RingDataCollect(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(GlobalResource.CPagePanelServicesRingProtection).Append(NL);
                l_builder.Append(T).Append(" " + GlobalResource.CPagePanelServicesTxt_lblLinkMode).Append(T).Append(p_siteReflector.RingObj.LinkMode.ToString()).Append(NL);
                l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T);

                // All ring ids go on the same line as the VLAN id label, each followed by a tab.
                foreach (int rindId in p_siteReflector.RingObj.RingIds)
                {
                    l_builder.Append(rindId.ToString()).Append(T);
                }

                l_builder.Append(NL);
                l_builder.Append(T).Append(" " + GlobalResource.Ring_lblMaxAllowedTime).Append(T).Append(p_siteReflector.RingObj.MaxAllowedTimeFromLastRPM.ToString()).Append(NL);
                l_builder.Append(T).Append(" " + GlobalResource.Ring_lblMinRequiredTime).Append(T).Append(p_siteReflector.RingObj.MinTimeRequiredForRecovery.ToString()).Append(NL);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the QoS mode and a header, then one row per QoS array key: the key's name
        /// followed by its integer values, each preceded by two tabs. Exceptions are logged and
        /// keep what was written.
        /// </summary>
        private void QoSDataCollect(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(GlobalResource.qosFrmTitle).Append(NL);
                l_builder.Append(T).Append(" ").Append(GlobalResource.ctlHotStanbyConfigTxt_lblHotStandbyMode).Append(T).Append(p_siteReflector.QoSDataModel.Mode).Append(NL);
                l_builder.Append(T).Append(T).Append(T).Append(" " + GlobalResource.qosRT).Append(T).Append(" " + GlobalResource.qosNRT).Append(T).Append(" " + GlobalResource.qosControlled).Append(T).Append(" " + GlobalResource.mirTxtNotLimitedValue).Append(NL);
                foreach (GlobalConsts.eQoSDataArrays arr in p_siteReflector.QoSDataModel.QoSData.Keys)
                {
                    l_builder.Append(T).Append(arr);
                    foreach (int val in p_siteReflector.QoSDataModel.QoSData[arr])
                    {
                        l_builder.Append(T).Append(T).Append(val.ToString());
                    }
                    l_builder.Append(NL);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the sync-loss threshold heading and value; exceptions are logged.
        /// </summary>
        private void AddSyncThresholdData(CODUReflectionObj p_siteReflector, StringBuilder l_builder)
        {
            try
            {
                l_builder.Append(T).Append(" " + GlobalResource.frmSynclossThresholdCaption).Append(NL);
                l_builder.Append(T).Append(T).Append(GlobalResource.frmSynclossThreasholdTitle).Append(p_siteReflector.SyncLossThreshold).Append(NL);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Returns the channel bandwidth text for the link summary. Only the link states listed
        /// below produce a value; any other state, or a null BasicDataObj, gives an empty string.
        /// Without CBW support it returns "20". With BRS support it maps the bandwidth to a band
        /// constant; otherwise it returns the value divided by 1000, so 10000 gives "10".
        /// </summary>
        private string GetCBW()
        {
            try
            {
                string occupiedBandwidth = "";

                if (null == Link.BasicDataObj)
                {
                    return "";
                }

                switch (Link.BasicDataObj.LinkStatus)
                {
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSActive:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSInstallFullComp:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSScanning:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSProbing:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSTransmitting:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSUpdating:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSSoftUpgrade:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSActiveWComp:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSInstallWComp:
                    case WmuxCommonCS.GlobalConsts.eLinkStatus.WmuxLSSpectrumAnalysis:
                        {
                            if (Link.LocalProductId != null && Link.LocalProductId.CBWSupported)
                            {
                                // A null local reflector breaks out of the switch and returns
                                // occupiedBandwidth, which is still empty.
                                if (Link.LocalSiteReflector == null)
                                {
                                    break;
                                }
                                if (Link.LocalProductId.BRSSupported)
                                {
                                    switch (Link.LocalSiteReflector.CurrentChannelBandwidthValue)
                                    {
                                        // Bandwidth values 5000, 10000 and 20000 select the
                                        // single, double and quad band constants; any other value
                                        // falls back to "20".
                                        case 5000:
                                            occupiedBandwidth = WmuxCommonCS.GlobalConsts.SINGLE_BAND;
                                            break;
                                        case 10000:
                                            occupiedBandwidth = WmuxCommonCS.GlobalConsts.DOUBLE_BAND;
                                            break;
                                        case 20000:
                                            occupiedBandwidth = WmuxCommonCS.GlobalConsts.QUAD_BAND;
                                            break;
                                        default:
                                            occupiedBandwidth = "20";
                                            break;
                                    }
                                }
                                else
                                {
                                    return Convert.ToString(Link.LocalSiteReflector.CurrentChannelBandwidthValue / 1000);
                                }
                            }
                            else
                            {
                                return "20";
                            }
                            break;
                        }
                    default:
                        return "";
                }

                return occupiedBandwidth;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return "";
            }
        }

        /// <summary>
        /// Maps a link status to its display constant. Down and Disabled share one text, and
        /// Updating and SoftUpgrade share another. For the two compatibility states the text
        /// follows the remote product's ForwardsCompatibility, and each with-warning variant shares
        /// its plain variant's text. An unmatched compatibility value reads as not responding, and
        /// any unlisted status as unknown.
        /// </summary>
        private String ConvertLinkStatus(GlobalConsts.eLinkStatus p_linkStatus)
        {
            switch (p_linkStatus)
            {
                case GlobalConsts.eLinkStatus.WmuxNotResponding:
                    return (GlobalConsts.WmuxNotResponding);
                case GlobalConsts.eLinkStatus.WmuxLSDown:
                case GlobalConsts.eLinkStatus.WmuxLSDisabled:
                    return (GlobalConsts.WmuxLSDown);
                case GlobalConsts.eLinkStatus.WmuxLSActive:
                    return (GlobalConsts.WmuxLSActive);
                case GlobalConsts.eLinkStatus.WmuxLSInstallFullComp:
                    return (GlobalConsts.WmuxLSInstallFullComp);
                case GlobalConsts.eLinkStatus.WmuxLSScanning:
                    return (GlobalConsts.WmuxLSScanning);
                case GlobalConsts.eLinkStatus.WmuxLSProbing:
                    return (GlobalConsts.WmuxLSProbing);
                case GlobalConsts.eLinkStatus.WmuxLSTransmitting:
                    return (GlobalConsts.WmuxLSTransmitting);
                case GlobalConsts.eLinkStatus.WmuxLSUpdating:
                case GlobalConsts.eLinkStatus.WmuxLSSoftUpgrade:
                    return (GlobalConsts.WmuxLSActiveWKey);
                case GlobalConsts.eLinkStatus.WmuxLSBITFailed:
                    return (GlobalConsts.WmuxLSBITFailed);
                case GlobalConsts.eLinkStatus.WmuxLSActiveWComp:
                    {
                        // Link.RemoteProductId is read without a null check, so these two states
                        // need a remote product id.
                        switch (Link.RemoteProductId.ForwardsCompatibility)
                        {
                            case CProductID.eMismatch.eFullComp:
                            case CProductID.eMismatch.eFullCompWithWarning:
                                return (GlobalConsts.WmuxLSActiveFullComp);
                            case CProductID.eMismatch.eRestrictedComp:
                            case CProductID.eMismatch.eRestrictedCompWithWarning:
                                return (GlobalConsts.WmuxLSActiveRestrictedComp);
                            case CProductID.eMismatch.eComp_SU:
                            case CProductID.eMismatch.eCompWithWarning_SU:
                                return (GlobalConsts.WmuxLSActiveSUComp);
                            case CProductID.eMismatch.eNOComp:
                            case CProductID.eMismatch.eNOCompWithWarning:
                                return (GlobalConsts.WmuxLSActiveNOComp);
                            default:
                                return (GlobalConsts.WmuxNotResponding);
                        }
                    }
                case GlobalConsts.eLinkStatus.WmuxLSInstallWComp:
                    {
                        switch (Link.RemoteProductId.ForwardsCompatibility)
                        {
                            case CProductID.eMismatch.eFullComp:
                            case CProductID.eMismatch.eFullCompWithWarning:
                                return (GlobalConsts.WmuxLSInstallFullComp);
                            case CProductID.eMismatch.eRestrictedComp:
                            case CProductID.eMismatch.eRestrictedCompWithWarning:
                                return (GlobalConsts.WmuxLSInstallRestrictedComp);
                            case CProductID.eMismatch.eComp_SU:
                            case CProductID.eMismatch.eCompWithWarning_SU:
                                return (GlobalConsts.WmuxLSInstallSUComp);
                            case CProductID.eMismatch.eNOComp:
                            case CProductID.eMismatch.eNOCompWithWarning:
                                return (GlobalConsts.WmuxLSInstallNOComp);
                            default:
                                return (GlobalConsts.WmuxNotResponding);
                        }
                    }
                case GlobalConsts.eLinkStatus.WmuxLSInactive:
                    return (GlobalConsts.WmuxLSInactive);
                case GlobalConsts.eLinkStatus.WmuxLSIncompatibleIDU:
                    return (GlobalConsts.WmuxLSIncompatibleIDU);
                case GlobalConsts.eLinkStatus.WmuxLSSpectrumAnalysis:
                    return (GlobalConsts.WmuxLSSpectrumAnalysis);
                default:
                    return (GlobalConsts.WmuxUnknown);
            }
        }

        /// <summary>
        /// Final PM callback. It reports the data as the ePM step, marked successful only when the
        /// builder is not null. Then it unsubscribes and disposes the PM model, so a later
        /// PMDataRequested starts with a fresh one.
        /// </summary>
        private void PM_ResponsePMPacketsHandler(StringBuilder p_strBuilder)
        {
            m_controller.ResponseData(p_strBuilder, (int)CDataStep.ePM, p_strBuilder != null);
            if (null != m_pmModel)
            {
                this.RemovePMEvents();
                m_pmModel.Dispose();
                m_pmModel = null;
            }
        }

        /// <summary>
        /// PM failure callback: reports ePM as failed with no data, then releases the model in the
        /// same way as the success path.
        /// </summary>
        void m_pmModel_Failed(GlobalConsts.eCommunityType Community, GlobalConsts.eQueryStages queryStage)
        {
            m_controller.ResponseData(null, (int)CDataStep.ePM, false);
            if (null != m_pmModel)
            {
                this.RemovePMEvents();
                m_pmModel.Dispose();
                m_pmModel = null;
            }
        }

        /// <summary>
        /// Raised by the PM model once its interface table is ready; both arguments are ignored. It
        /// posts through Dispatch.BeginOnUiThread so the worker is started from there, and the
        /// worker then runs CollectPM to request the PM data.
        /// </summary>
        private void PM_UpdatedInterfaceTable(GlobalConsts.eLinkStatus LinkStatus, bool p_forceUpdate)
        {
            System.Windows.Threading.Dispatch.BeginOnUiThread(() =>
            {
                this.RunDiagnosticRequestAsync(eSteps.ePM, this.CollectPM);
            });
        }

        /// <summary>
        /// Joins the site chain. For the local site, with the link available and no cancel, it
        /// repeats the local request set against community 102: ring, QoS, CRC and sync-loss
        /// threshold, and inventory. Those answers come back through
        /// RemoteSiteReflector_DataUpdated. In every other case it starts the worker on
        /// CollectSitesData as the eSite step. The other cases are: the remote finished, the link
        /// is down, or the collection was cancelled.
        /// </summary>
        private void SiteDataUpdated(bool isLocal)
        {
            if (isLocal && Link.LinkManager.LinkAvailable && (!m_Cancel))
            {
                //local site completed - now start remote
                if (Link.LocalSiteReflector.RingObj != null && Link.LocalSiteReflector.RingObj.Supported)
                {
                    // The optional remote requests are decided by the local site's ring object and
                    // the local product's flags, not by the remote's.
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveRingData, null, GlobalConsts.eCommunityType.eCommunityType_102);
                }
                if (Link.LocalProductId != null && Link.LocalProductId.QoSSupported)
                {
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveQoS, null, GlobalConsts.eCommunityType.eCommunityType_102);
                }

                if (Link.LocalProductId != null && Link.LocalProductId.OduSyncLossSupported)
                {
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveCrcData, null, GlobalConsts.eCommunityType.eCommunityType_102);
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveSyncLossThreshold, null, GlobalConsts.eCommunityType.eCommunityType_102);
                }

                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveInventory, null, GlobalConsts.eCommunityType.eCommunityType_102);
            }
            else
            {
                MyArguments tmpMyArguments = new MyArguments();

                tmpMyArguments.CollectDataAssingMethod = this.CollectSitesData;
                tmpMyArguments.Step = (int)CDataStep.eSite;

                // SiteDataUpdated can be reached from both the VLAN and the sync-loss stages of
                // the same site; a call made while the worker is already running is dropped here.
                if ((null != m_worker) && (!m_worker.IsBusy))
                {
                    m_worker.RunWorkerAsync(tmpMyArguments);
                }
            }
        }

        /// <summary>
        /// Returns the VLANSupported flag of the local or the remote product; the product id must
        /// exist.
        /// </summary>
        private bool IduVlanSupported(bool isLocal)
        {
            return isLocal ? Link.LocalProductId.VLANSupported : Link.RemoteProductId.VLANSupported;
        }

        /// <summary>
        /// Uses PortConnectionsSupported of the local or remote product as the flag for the ODU
        /// VLAN requests.
        /// </summary>
        private bool OduVlanSupported(bool isLocal)
        {
            return isLocal ? Link.LocalProductId.PortConnectionsSupported : Link.RemoteProductId.PortConnectionsSupported;
        }

        /// <summary>
        /// Subscribes to both site reflectors' DataUpdated and FailedGetData. The two share one
        /// failure handler, which tells sites apart only by query stage. Both reflectors must exist
        /// whenever LinkManager does; errors are logged.
        /// </summary>
        private void AddEvents()
        {
            try
            {
                if (Link.LinkManager != null)
                {
                    Link.LocalSiteReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                    Link.RemoteSiteReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);

                    Link.LocalSiteReflector.FailedGetData += new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                    Link.RemoteSiteReflector.FailedGetData += new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Removes first so repeated calls never leave the PM handlers subscribed twice; with no
        /// model nothing is attached.
        /// </summary>
        private void AddPMEvents()
        {
            this.RemovePMEvents();
            if (m_pmModel != null)
            {
                m_pmModel.UpdatedInterfacesTableEvent += new UpdatedInterfacesTable(PM_UpdatedInterfaceTable);
                m_pmModel.Failed += new FailedEventHandler(m_pmModel_Failed);
                m_pmModel.ResponsePMPacketsHandler += new ResponsePMPackets(PM_ResponsePMPacketsHandler);
            }
        }

        /// <summary>
        /// Undoes AddEvents, then removes the PM and alarm subscriptions too. Removing with new
        /// delegate instances works because delegates compare equal by target and method.
        /// </summary>
        private void RemoveEvents()
        {
            try
            {
                if (Link.LinkManager != null)
                {
                    Link.LocalSiteReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                    Link.RemoteSiteReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);


                    Link.LocalSiteReflector.FailedGetData -= new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                    Link.RemoteSiteReflector.FailedGetData -= new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                }
                this.RemovePMEvents();
                this.RemoveAAEvents();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void RemovePMEvents()
        {
            try
            {
                if (m_pmModel != null)
                {
                    m_pmModel.UpdatedInterfacesTableEvent -= new UpdatedInterfacesTable(PM_UpdatedInterfaceTable);
                    m_pmModel.ResponsePMPacketsHandler -= new ResponsePMPackets(PM_ResponsePMPacketsHandler);
                    m_pmModel.Failed -= new FailedEventHandler(m_pmModel_Failed);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Removes first so the handlers are attached only once. The adapter's events also carry
        /// other queries, which is why both handlers filter by query stage.
        /// </summary>
        private void AddAAEvents()
        {
            if (Link.LinkManager == null)
            {
                return;
            }

            this.RemoveAAEvents();
            Link.LinkManager.CLAdapter.TableAsynchResponse += new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(TableAsynchResponse);
            Link.LinkManager.CLAdapter.BLNoResponse += new EventHandler<NoResponseEventArgs>(BLNoResponse);
        }

        /// <summary>
        /// Re-posts itself to the sync object's thread. Only a timeout at the alarm
        /// site-description stage ends the alarm step, as a failure with no data; timeouts at other
        /// stages are ignored.
        /// </summary>
        private void BLNoResponse(object sender, NoResponseEventArgs e)
        {
            if (m_synchObject.InvokeRequired)
            {
                m_synchObject.BeginInvoke(new EventHandler<NoResponseEventArgs>(BLNoResponse), new object[] { sender, e });
                return;
            }

            if (e.QueryStage == GlobalConsts.eQueryStages.eGetActAlarmSiteDesc)
            {
                m_controller.ResponseData(null, (int)CDataStep.eAA, false);
                this.RemoveAAEvents();
            }
        }

        /// <summary>
        /// Receives alarm tables from the adapter and builds the active-alarms section one site at
        /// a time. A null table fails the step. Each call appends a site title and one
        /// tab-separated row per alarm to m_ActiveAlarmsData. Any exception is logged, fails the
        /// step and unsubscribes.
        /// </summary>
        private void TableAsynchResponse(object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            try
            {
                // The adapter raises this event for other queries as well, so anything outside the
                // alarm site-description stage is ignored.
                if (e.QueryStage != GlobalConsts.eQueryStages.eGetActAlarmSiteDesc)
                {
                    return;
                }
                if (e.MessageData == null)
                {
                    if (m_synchObject.InvokeRequired)
                    {
                        m_synchObject.BeginInvoke(new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(TableAsynchResponse), new object[] { sender, e });
                        return;
                    }
                    m_controller.ResponseData(null, (int)CDataStep.eAA, false);
                    this.RemoveAAEvents();
                    return;
                }
                if (m_synchObject.InvokeRequired)
                {
                    // Before marshalling, the rows are copied into a new dictionary and the copy
                    // replaces MessageData in the event args. The re-posted call then reads the
                    // copy rather than the dictionary the adapter handed over.
                    Dictionary<int, SNMPVariables> tmpDict = new Dictionary<int, SNMPVariables>(e.MessageData.Count);
                    foreach (int key in e.MessageData.Keys)
                    {
                        tmpDict.Add(key, e.MessageData[key]);
                    }
                    e.MessageData = tmpDict;
                    m_synchObject.BeginInvoke(new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(TableAsynchResponse), new object[] { sender, e });
                    return;
                }
                // Stays at the default DateTime if the community is neither 101 nor 102; in that
                // case no title line is written either.
                DateTime DateTimeReboot = new DateTime();
                if (e.Community == GlobalConsts.eCommunityType.eCommunityType_101)
                {
                    m_ActiveAlarmsData.Append(GlobalResource.frmActiveAlarmsTitle).Append(" - ").Append(GlobalResource.genTxt_btnSite).Append(" ").Append(Link.LocalSiteReflector.Name).Append(NL);
                    DateTimeReboot = Link.LocalSiteReflector.RebootTime;
                }
                if (e.Community == GlobalConsts.eCommunityType.eCommunityType_102)
                {
                    m_ActiveAlarmsData.Append(GlobalResource.frmActiveAlarmsTitle).Append(" - ").Append(GlobalResource.genTxt_btnSite).Append(" ").Append(Link.RemoteSiteReflector.Name).Append(NL);
                    DateTimeReboot = Link.RemoteSiteReflector.RebootTime;
                }
                // Each alarm is read by position. Variable 0 is formatted against the site's
                // reboot time, and variable 1 is written as is. Variable 2 goes through
                // GetInterfaceDescription, and variable 3 is converted to an int and printed as
                // its eTrapType name.
                foreach (SNMPVariables item in e.MessageData.Values)
                {
                    m_ActiveAlarmsData.Append(GlobalMethods.GetDateTimeStrNew(item[0].Value, DateTimeReboot)).Append(T);
                    m_ActiveAlarmsData.Append(item[1].Value).Append(T);
                    m_ActiveAlarmsData.Append(m_AAModel.GetInterfaceDescription(item[2].Value, e.Community)).Append(T);
                    m_ActiveAlarmsData.Append(((GlobalConsts.eTrapType)Convert.ToInt32(item[3].Value)).ToString()).Append(T);
                    m_ActiveAlarmsData.Append(Environment.NewLine);
                }
                m_ActiveAlarmsData.Append(Environment.NewLine);
                // After the 101 table, the 102 table is requested when possible and this method
                // runs again for it; the combined text is sent only after the last table. The
                // buffer is then reset to a single title line. That line therefore begins every
                // later report, while the first report after construction starts directly with a
                // site title.
                if ((e.Community == GlobalConsts.eCommunityType.eCommunityType_101) && (Link.LinkManager.LinkAvailable) && (!m_Cancel))
                {
                    m_AAModel.GetActiveAlarmsTableAsynch(GlobalConsts.eCommunityType.eCommunityType_102);
                }
                else
                {
                    m_controller.ResponseData(m_ActiveAlarmsData, (int)CDataStep.eAA, true);
                    this.RemoveAAEvents();
                    m_ActiveAlarmsData.Remove(0, m_ActiveAlarmsData.Length);
                    m_ActiveAlarmsData.Append(GlobalResource.frmActiveAlarmsTitle).Append(NL);
                }
            }
            catch (Exception ex)
            {
                // On any failure the step is reported as failed and the handlers are removed. Text
                // already in m_ActiveAlarmsData is not cleared, so it stays at the start of the
                // next report.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                m_controller.ResponseData(null, (int)CDataStep.eAA, false);
                this.RemoveAAEvents();
            }
        }

        /// <summary>
        /// Tolerates a missing link manager or adapter, so it is safe to call during Dispose and
        /// after failures.
        /// </summary>
        private void RemoveAAEvents()
        {
            if (Link.LinkManager == null)
            {
                return;
            }
            if (Link.LinkManager.CLAdapter == null)
            {
                return;
            }
            Link.LinkManager.CLAdapter.TableAsynchResponse -= new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(TableAsynchResponse);
            Link.LinkManager.CLAdapter.BLNoResponse -= new EventHandler<NoResponseEventArgs>(BLNoResponse);
        }

        /// <summary>
        /// Drives the local half of the history, spectrum, site and HSS chains by query stage,
        /// after re-posting itself to the sync object's thread. Stages not listed here are ignored.
        /// </summary>
        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages queryStage)
        {
            const bool isLocalAvailable = true;

            try
            {
                if (this.m_synchObject != null && m_synchObject.InvokeRequired)
                {
                    this.m_synchObject.BeginInvoke(new Action<GlobalConsts.eQueryStages>(this.LocalSiteReflector_DataUpdated), new object[] { queryStage });
                    return;
                }

                switch (queryStage)
                {
                    case GlobalConsts.eQueryStages.eGetHistoryEvents:
                        // Moves on to the remote site only if the link is up, the remote product
                        // supports history events and nothing was cancelled; otherwise the history
                        // step runs with what is available.
                        if (Link.LinkManager.LinkAvailable && Link.RemoteProductId.HistoryEventsSupported && (!m_Cancel))
                        {
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveHistoryEvents, null, GlobalConsts.eCommunityType.eCommunityType_102);
                        }
                        else
                        {
                            this.RunDiagnosticRequestAsync(eSteps.eHistoryEvents);
                        }
                        break;
                    case GlobalConsts.eQueryStages.eSpectrumBinListRetrieved:
                        // This checks only the remote product's SpectrumSupported flag, not the
                        // remote analysis state that IsRetrieveSpectrumRemoteAvailable also tests.
                        if (Link.LinkManager.LinkAvailable && Link.RemoteProductId.SpectrumSupported && (!m_Cancel))
                        {
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveSpectrumData, null, GlobalConsts.eCommunityType.eCommunityType_102);
                        }
                        else
                        {
                            this.RunDiagnosticRequestAsync(eSteps.eSpectrum);
                        }
                        break;
                    // When either VLAN kind is supported, further requests are raised and the
                    // chain continues at later stages. Without either, the local site part ends
                    // here.
                    case GlobalConsts.eQueryStages.eGetIduVlanData:
                        if (IduVlanSupported(isLocalAvailable) || OduVlanSupported(isLocalAvailable))
                        {
                            if (IduVlanSupported(isLocalAvailable))
                            {
				                // collect idu vlan membership data
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveIduVlanMembership, null, GlobalConsts.eCommunityType.eCommunityType_101);

                                // collect port connection data
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrievePortConnection, null, GlobalConsts.eCommunityType.eCommunityType_101);
                            }
                            if (OduVlanSupported(isLocalAvailable))
                            {
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveOduVlan, null, GlobalConsts.eCommunityType.eCommunityType_101);
                            }
                        }
                        else
                        {
                            this.SiteDataUpdated(isLocalAvailable);
                        }
                        break;
                    case GlobalConsts.eQueryStages.eGetOduSfpPortsData:
                        // Only when ODU VLAN (port connections) is not supported does the
                        // SFP-ports stage end the local site part; otherwise this stage does
                        // nothing here.
                        if (!OduVlanSupported(isLocalAvailable))
                        {
                            this.SiteDataUpdated(isLocalAvailable);
                        }
                        break;
                    // The hub or bridge mode answer triggers the SFP-ports read, continuing the
                    // chain port connection, then hub or bridge mode, then SFP ports.
                    case GlobalConsts.eQueryStages.eOduHubBridgeModeRetrieved:
                        {
                            // collect odu sfp ports data
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveOduVlanSfpPorts, null, GlobalConsts.eCommunityType.eCommunityType_101);
                        }
                        break;
                    // The port-connection answer triggers the hub or bridge mode read, the next
                    // link in the same chain.
                    case GlobalConsts.eQueryStages.ePortConnectionRetrieved:
                        {
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveOduHubBridgeMode, null, GlobalConsts.eCommunityType.eCommunityType_101);
                        }
                        break;
                    // The sync-loss threshold answer also ends the local site part;
                    // SiteDataUpdated's busy check absorbs a second ending from the VLAN path.
                    case GlobalConsts.eQueryStages.eAfterSyncLossThreshold:
                        {
                            this.SiteDataUpdated(isLocalAvailable);
                        }
                        break;
                    case GlobalConsts.eQueryStages.eSnmpDiscovery:
                        // With a non-zero device count nothing is done here, and the tables are
                        // built when eHssDiscoveryData arrives; with zero devices they are built
                        // at once.
                        if (Link.MasterSiteReflector.HSSState.NumberOfDiscoveryDevices != 0)
                        {
                            return;
                        }
                        RunDiagnosticRequestAsync(eSteps.eHssEthernet, CollectHssEthDiscoveryTable);
                        break;
                    case GlobalConsts.eQueryStages.eHssDiscoveryData:
                        RunDiagnosticRequestAsync(eSteps.eHssEthernet, CollectHssEthDiscoveryTable);
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Mirrors the local handler for community 102, except that history and spectrum end their
        /// chains directly because no further site follows. It ends the site part through
        /// SiteDataUpdated(false), which starts the worker.
        /// </summary>
        private void RemoteSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.m_synchObject != null && m_synchObject.InvokeRequired)
                {
                    this.m_synchObject.BeginInvoke(new Action<GlobalConsts.eQueryStages>(this.RemoteSiteReflector_DataUpdated), new object[] { p_queryStage });
                    return;
                }

                const bool isLocalAvailable = false;

                switch (p_queryStage)
                {
		            case GlobalConsts.eQueryStages.eGetHistoryEvents:
                        this.RunDiagnosticRequestAsync(eSteps.eHistoryEvents);
                        break;
                    case GlobalConsts.eQueryStages.eSpectrumBinListRetrieved:
                        this.RunDiagnosticRequestAsync(eSteps.eSpectrum);
                        break;
                    case GlobalConsts.eQueryStages.eGetIduVlanData:
                        if (IduVlanSupported(isLocalAvailable) || OduVlanSupported(isLocalAvailable))
                        {
                            if (IduVlanSupported(isLocalAvailable))
                            {
				                // collect idu vlan membership data
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveIduVlanMembership, null, GlobalConsts.eCommunityType.eCommunityType_102);
				
				                // collect port connection data
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrievePortConnection, null, GlobalConsts.eCommunityType.eCommunityType_102);
                            }
                            if (OduVlanSupported(isLocalAvailable))
                            {
                                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveOduVlan, null, GlobalConsts.eCommunityType.eCommunityType_102);
                            }
                        }
                        else
                        {
                            this.SiteDataUpdated(isLocalAvailable);
                        }
                        break;
                    case GlobalConsts.eQueryStages.eGetOduSfpPortsData:
                        if (!OduVlanSupported(isLocalAvailable))
                        {
                            this.SiteDataUpdated(isLocalAvailable);
                        }
                        break;
                    case GlobalConsts.eQueryStages.eOduHubBridgeModeRetrieved:
                        {
                            // collect odu sfp ports data
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveOduVlanSfpPorts, null, GlobalConsts.eCommunityType.eCommunityType_102);
                        }
                        break;

                    case GlobalConsts.eQueryStages.ePortConnectionRetrieved:
                        {
                            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveOduHubBridgeMode, null, GlobalConsts.eCommunityType.eCommunityType_102);
                        }
                        break;

                    case GlobalConsts.eQueryStages.eAfterSyncLossThreshold:
                        {
                            this.SiteDataUpdated(isLocalAvailable);
                        }
                        break;
                    case GlobalConsts.eQueryStages.eSnmpDiscovery:
                        if (Link.MasterSiteReflector.HSSState.NumberOfDiscoveryDevices != 0)
                        {
                            return;
                        }
                        RunDiagnosticRequestAsync(eSteps.eHssEthernet, CollectHssEthDiscoveryTable);
                        break;
                    case GlobalConsts.eQueryStages.eHssDiscoveryData:
                        RunDiagnosticRequestAsync(eSteps.eHssEthernet, CollectHssEthDiscoveryTable);
                        break;
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reports a failed step to the controller according to the query stage, for either site.
        /// History events fail the eLog step and spectrum fails eSpectrum. The VLAN, CRC, SFP and
        /// hub/bridge stages fail eSite, and the ring, QoS and HSS discovery stages fail
        /// eHssEthDiscovery. Other stages are ignored and get no reply from here.
        /// </summary>
        void SiteReflector_FailedGetData(WmuxCommonCS.GlobalConsts.eCommunityType p_communityType, WmuxCommonCS.GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.m_synchObject != null && m_synchObject.InvokeRequired)
                {
                    this.m_synchObject.BeginInvoke(new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(this.SiteReflector_FailedGetData), new object[] { p_communityType, p_queryStage });
                    return;
                }
                switch (p_queryStage)
                {
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eGetHistoryEvents:
                        m_controller.ResponseData(null, (int)CDataStep.eLog, false);
                        break;
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eSpectrumBinListRetrieved:
                        m_controller.ResponseData(null, (int)CDataStep.eSpectrum, false);
                        break;
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eGetIduVlanData:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eRetrieveCrcData:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eGetOduSfpPortsData:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eAfterCrcConfiguration:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eOduHubBridgeModeRetrieved:
                        m_controller.ResponseData(null, (int)CDataStep.eSite, false);
                        break;
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eRingConfigurationRetrieved:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eQoSConfigurationRetrieved:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eSnmpDiscovery:
                    case WmuxCommonCS.GlobalConsts.eQueryStages.eHssDiscoveryData:
                        m_controller.ResponseData(null, (int)CDataStep.eHssEthDiscovery, false);
                        break;
                }
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region public methods

        /// <summary>
        /// Detaches and disposes the worker first, so any later RunDiagnosticRequestAsync or
        /// SiteDataUpdated sees null and starts nothing. It then releases the diagnostics
        /// multi-request on the device manager's adapter and removes all event subscriptions.
        /// </summary>
        public void Dispose()
        {
            if (m_worker != null)
            {
                m_worker.DoWork -= new DoWorkEventHandler(DoWork);
                m_worker.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(RunWorkerCompleted);
                m_worker.Dispose();
                m_worker = null;
            }
            if (Link.DeviceManager != null)
            {
                Link.DeviceManager.CLAdapter.DisposeMultiRequest(GlobalConsts.eBusinessLogicTypes.eDiagnostics);
            }
            m_synchObject = null;
            RemoveEvents();
        }

        /// <summary>
        /// Collects the workstation section on the worker; no device reads are involved.
        /// </summary>
        public void SystemDataRequested()
        {
            this.RunDiagnosticRequestAsync(eSteps.eSystem, this.CollectSystemData);
        }

        /// <summary>
        /// Collects the link summary on the worker from data already held by the link objects.
        /// </summary>
        public void LinkDataRequested()
        {
            this.RunDiagnosticRequestAsync(eSteps.eLink, this.CollectLinkData);
        }

        /// <summary>
        /// Stores the logger, then starts the history chain at the local site when it supports
        /// history events; otherwise the history step runs at once without any device reads.
        /// </summary>
        public void EventLogsRequested(ICollectData p_frmLogger)
        {
            m_frmLogger = p_frmLogger;
            if (Link.LocalProductId != null && Link.LocalProductId.HistoryEventsSupported)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveHistoryEvents, null, GlobalConsts.eCommunityType.eCommunityType_101);
            }
            else
            {
                this.RunDiagnosticRequestAsync(eSteps.eHistoryEvents);
            }
        }

        /// <summary>
        /// Starts the site chain by raising, for community 101, the inventory read plus the
        /// optional ring, QoS, CRC and sync-loss threshold reads. Nothing is collected here; the
        /// worker starts later from SiteDataUpdated. Link.LinkManager and the local reflector must
        /// exist.
        /// </summary>
        public void SitesDataRequested()
        {
            if (Link.LocalSiteReflector.RingObj != null && Link.LocalSiteReflector.RingObj.Supported)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveRingData, null, GlobalConsts.eCommunityType.eCommunityType_101);
            }
            if (Link.LocalProductId != null && Link.LocalProductId.QoSSupported)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveQoS, null, GlobalConsts.eCommunityType.eCommunityType_101);
            }
            if (Link.LocalProductId != null && Link.LocalProductId.OduSyncLossSupported)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveCrcData, null, GlobalConsts.eCommunityType.eCommunityType_101);
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveSyncLossThreshold, null, GlobalConsts.eCommunityType.eCommunityType_101);
            }
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveInventory, null, GlobalConsts.eCommunityType.eCommunityType_101);
        }

        /// <summary>
        /// Prefers the local site and asks the remote directly only when the local cannot run
        /// spectrum analysis. When neither can, nothing is requested and the controller gets no
        /// reply for this step.
        /// </summary>
        public void SpectrumDataRequested()
        {
            if (this.IsRetrieveSpectrumLocalAvailable)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveSpectrumData, null, GlobalConsts.eCommunityType.eCommunityType_101);
            }
            else if (this.IsRetrieveSpectrumRemoteAvailable)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveSpectrumData, null, GlobalConsts.eCommunityType.eCommunityType_102);
            }
        }

        /// <summary>
        /// The new interval stays in effect for later monitor requests as well, since nothing
        /// restores the default.
        /// </summary>
        public void MonitorDataRequested(int p_monitorInterval)
        {
            m_monitorInterval = p_monitorInterval;
            this.RunDiagnosticRequestAsync(eSteps.eMonitor, this.CollectMonitorData);
        }

        /// <summary>
        /// Chooses a PM model by link type. WCT2KA takes the extended model only when both sites
        /// support ring, and WCT1K03 takes its extended model only when both products support TDM
        /// backup. The request itself starts once the model raises its interface-table event.
        /// </summary>
        public void PMDataRequested()
        {
            if (Link.LinkManager == null)
            {
                return;
            }
            if (Link.LinkType == WmuxCommonCS.GlobalConsts.eProjectType.WCT2KA)
            {
                if (IsLocalRingSupported && IsRemoteRingSupported)
                {
                    m_pmModel = new CPerformanceMonitorModel2000Ext();
                }
                else
                {
                    m_pmModel = new CPerformanceMonitorModel2000();
                }
            }
            else if (Link.LinkType == WmuxCommonCS.GlobalConsts.eProjectType.WCT1K03)
            {
                if (IsTdmBackupSupported)
                {
                    m_pmModel = new CPerformanceMonitorModel1000Ext();
                }
                else
                {
                    m_pmModel = new CPerformanceMonitorModel1000();
                }
            }
            // For link types other than WCT2KA and WCT1K03 no new model is created, and
            // AddPMEvents works on whatever m_pmModel already holds.
            AddPMEvents();
        }

        /// <summary>
        /// Creates a fresh alarms model and subscribes before starting the worker, so the first
        /// table response cannot arrive unhandled.
        /// </summary>
        public void ActiveAlarmsDataRequested()
        {
            if (Link.LinkManager == null)
            {
                return;
            }

            m_AAModel = new CActiveAlarmsModel();
            this.AddAAEvents();
            this.RunDiagnosticRequestAsync(eSteps.eActiveAlarms, this.CollectActiveAlarms);
        }

        /// <summary>
        /// Gathers HSS-over-Ethernet tables from the master site. If the master product supports
        /// HSS over Ethernet, both discovery reads are raised for the master community and the
        /// tables are built in the DataUpdated handlers. Otherwise only an empty step runs.
        /// </summary>
        public void HssEthernetDataRequested()
        {
            // Don't interrups for remote that can not supported of HSS over the Ethernet
            if (Link.LinkManager == null)
            {
                return;
            }

            bool remoteHssEthernetSupported = Link.MasterProductId != null &&
                                              Link.MasterProductId.HssOverTheEthernetSupported;

            // If both sites don't alive don't interrupt
            if (Link.MasterSiteReflector.MasterCommunityType == WmuxCommonCS.GlobalConsts.eCommunityType.eCommunityType_102 &&
                !Link.LinkManager.LinkAvailable)
            {
                // When the master site's master community type is 102 and the link is down, only
                // the empty step is run.
                remoteHssEthernetSupported = false;
            }

            if (!remoteHssEthernetSupported)
            {
                this.RunDiagnosticRequestAsync(eSteps.eHssEthernet);
            }
            else
            {
                // In this interrupts "retrieve other site" option will be executed
                GlobalConsts.eCommunityType communityType = Link.LinkManager.MasterCommunityType;
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveHssEthDiscovery,
                                                       null, communityType);

                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.eRetrieveSnmpDiscoveryOperMode, DiscoveryOptions.RetrieveOtherSite, communityType);
            }
        }

        /// <summary>
        /// Packs the step and the optional collector for DoWork and starts the worker. If the
        /// worker is busy or disposed the request is dropped without notice. With no collector,
        /// DoWork's default branch returns an empty builder.
        /// </summary>
        private void RunDiagnosticRequestAsync(eSteps step, Func<StringBuilder> dataCollect = null)
        {
            MyArguments tmpMyArguments = new MyArguments();

            tmpMyArguments.Step = (int)step;
            tmpMyArguments.CollectDataAssingMethod = dataCollect;

            if ((null != m_worker) && (!m_worker.IsBusy))
            {
                m_worker.RunWorkerAsync(tmpMyArguments);
            }
        }

        /// <summary>
        /// A null Result, from DoWork throwing or receiving no arguments, ends here with no reply.
        /// eAA and ePM are skipped because their data comes through events. Every other step is
        /// reported as successful with its Data, which may be null.
        /// </summary>
        private void RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                MyArguments result = e.Result as MyArguments;

                if (result == null)
                {
                    return;
                }

                switch (result.Step)
                {
                    case (int)CDataStep.eAA:
                    case (int)CDataStep.ePM:
                        return;
                    // Event-log text is appended only when a logger was supplied; a null from
                    // CollectFormLoggerData adds nothing.
                    case (int)CDataStep.eLog:
                        if (null == m_frmLogger)
                        {
                            break;
                        }
                        StringBuilder tmpStrBld = this.CollectFormLoggerData();
                        if (null != tmpStrBld)
                        {
                            result.Data.Append(tmpStrBld);
                        }
                        break;
                    default:
                        break;
                }
                m_controller.ResponseData(result.Data, result.Step, true);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Runs on the worker thread. eLog and eSpectrum build the local and then the remote text
        /// inline, each site's text followed by a line break. Every other step calls the supplied
        /// collector. The result is a new MyArguments carrying the same step number.
        /// </summary>
        private void DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                MyArguments tmpMyArguments1 = e.Argument as MyArguments;

                if (tmpMyArguments1 == null)
                {
                    return;
                }
                MyArguments tmpMyArguments = new MyArguments();
                StringBuilder localBuilder = new StringBuilder();
                StringBuilder remoteBuilder = new StringBuilder();

                switch (tmpMyArguments1.Step)
                {
                    case (int)CDataStep.eLog:
                        if (Link.LinkManager != null)
                        {
                            // Local history needs local product support; remote history also needs
                            // the link to be available. LocalProductId must exist whenever
                            // LinkManager does.
                            if (Link.LocalProductId.HistoryEventsSupported)
                            {
                                localBuilder = this.CollectHistoryEvents(Link.LocalSiteReflector);
                                localBuilder.Append(this.NL);
                            }
                            if ((Link.LinkManager.LinkAvailable) && (Link.RemoteProductId.HistoryEventsSupported))
                            {
                                remoteBuilder = this.CollectHistoryEvents(Link.RemoteSiteReflector);
                                remoteBuilder.Append(this.NL);
                            }
                        }
                        // Local text comes first and the remote text is appended onto the local
                        // builder, which becomes the section data.
                        tmpMyArguments.Data = localBuilder.Append(remoteBuilder);
                        tmpMyArguments.Step = tmpMyArguments1.Step;
                        e.Result = tmpMyArguments;
                        break;
                    case (int)CDataStep.eSpectrum:
                        if (Link.LinkManager != null)
                        {
                            if (IsRetrieveSpectrumLocalAvailable)
                            {
                                localBuilder = Link.LocalSiteReflector.CollectSpectrumData(T.ToString());
                                localBuilder.Append(this.NL);
                            }
                            if (IsRetrieveSpectrumRemoteAvailable)
                            {
                                remoteBuilder = Link.RemoteSiteReflector.CollectSpectrumData(T.ToString());
                                remoteBuilder.Append(this.NL);
                            }
                        }
                        tmpMyArguments.Data = localBuilder.Append(remoteBuilder);
                        tmpMyArguments.Step = tmpMyArguments1.Step;
                        e.Result = tmpMyArguments;
                        break;
                    default:
                        tmpMyArguments.Data = (tmpMyArguments1.CollectDataAssingMethod != null) ? tmpMyArguments1.CollectDataAssingMethod() : new StringBuilder();
                        tmpMyArguments.Step = tmpMyArguments1.Step;
                        e.Result = tmpMyArguments;
                        break;
                }
                // Only sets CancellationPending after the result is stored; e.Cancel is not set,
                // so RunWorkerCompleted still receives e.Result.
                m_worker.CancelAsync();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region public properties

        /// <summary>
        /// Works both as a query and as a cancel request: true sets the flag, false only reads it.
        /// It is handed to the logger and the PM model as a callback.
        /// </summary>
        public bool OperationCancelled(bool p_forceCancel)
        {
            if (p_forceCancel)
            {
                m_Cancel = true;
            }
            return m_Cancel;
        }

        /// <summary>
        /// Reads the flag without changing it.
        /// </summary>
        public bool IsCancelledOperation()
        {
            return m_Cancel;
        }

        /// <summary>
        /// The only place the flag is cleared; call it before starting a new collection after a
        /// cancel.
        /// </summary>
        public void ClearCancelled()
        {
            m_Cancel = false;
        }

        /// <summary>
        /// True only when both the local and remote products exist and support TDM backup;
        /// PMDataRequested uses it to choose the WCT1K03 model.
        /// </summary>
        private bool IsTdmBackupSupported
        {
            get
            {
                return (Link.LocalProductId != null && Link.LocalProductId.TDMBackupSupported &&
                        Link.RemoteProductId != null && Link.RemoteProductId.TDMBackupSupported);
            }
        }

        /// <summary>
        /// True only when the local reflector and its ring object exist and the ring reports
        /// Supported.
        /// </summary>
        private bool IsLocalRingSupported
        {
            get
            {
                return (Link.LocalSiteReflector != null && Link.LocalSiteReflector.RingObj != null &&
                        Link.LocalSiteReflector.RingObj.Supported);
            }
        }

        /// <summary>
        /// Same test for the remote reflector; together with the local one it selects the extended
        /// WCT2KA model.
        /// </summary>
        private bool IsRemoteRingSupported
        {
            get
            {
                return (Link.RemoteSiteReflector != null && Link.RemoteSiteReflector.RingObj != null &&
                        Link.RemoteSiteReflector.RingObj.Supported);
            }
        }

        /// <summary>
        /// Requires the link to be available, a remote product that supports spectrum, and a remote
        /// analysis state other than eNotSupported. Link.LinkManager is read first, so it must not
        /// be null.
        /// </summary>
        private bool IsRetrieveSpectrumRemoteAvailable
        {
            get
            {
                return (Link.LinkManager.LinkAvailable &&
                        Link.RemoteProductId != null && Link.RemoteProductId.SpectrumSupported &&
                        (Link.RemoteSiteReflector.SpectrumAnalysis.SpecOperState != CSpectrumAnalysis.eSpectrumOperStates.eNotSupported));
            }
        }

        /// <summary>
        /// Requires a local product that supports spectrum and a local analysis state other than
        /// eNotSupported.
        /// </summary>
        private bool IsRetrieveSpectrumLocalAvailable
        {
            get
            {
                return (Link.LocalProductId != null && Link.LocalProductId.SpectrumSupported &&
                        Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState != CSpectrumAnalysis.eSpectrumOperStates.eNotSupported);
            }
        }

        #endregion
    }
}
