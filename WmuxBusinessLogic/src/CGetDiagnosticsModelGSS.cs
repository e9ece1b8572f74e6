/*
 * Gathers diagnostic text for a GSS device link on request and hands it to a controller through
 * ResponseData, tagged with a step number: 0 for system and workstation data, 1 for history events
 * plus the form logger's event log, 2 for the local site's configuration pages, and 3 for active
 * alarms. Text for steps 0 to 2 is built on one BackgroundWorker, and its completion handler
 * passes the result to the controller. Steps 1 and 2 start only when the local device reflector
 * reports the matching query stage through DataUpdated, and their failures arrive through
 * FailedGetData. Active alarms take another route: the worker only sends an asynchronous table
 * request, and the reply handler builds the text and reports it. Event handlers raised off the
 * owner's thread are re-posted through the ISynchronizeInvoke object first, and a shared m_Cancel
 * flag lets the longer collections stop early.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Text;
using WmuxCommonCS;
using WmuxMVCInterfaces;
using System.Reflection;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Implements IDisposable so that Dispose can detach from the worker, the local reflector and
    /// the adapter events; an instance that is never disposed stays subscribed to those static
    /// sources.
    /// </summary>
    public class CGetDiagnosticsModelGSS : IGetDiagnosticsModel, IDisposable
    {
        private delegate void RunWorkerCompletedDelegate(object sender, RunWorkerCompletedEventArgs e);

        /// <summary>
        /// Receives every result through ResponseData(data, step, success); it must be set with
        /// SetController before any request completes, because the handlers call it without
        /// checking for null.
        /// </summary>
        private IGetDiagnosticsModelAdapter m_controller;
        private BackgroundWorker m_worker;
        /// <summary>
        /// Thread owner used to marshal event handlers; the DataUpdated and FailedGetData handlers
        /// tolerate null here, but BLNoResponse and TableAsynchResponse dereference it directly.
        /// </summary>
        private System.ComponentModel.ISynchronizeInvoke m_synchObject;
        private delegate void SiteReflector_UpdatedDelegate(GlobalConsts.eQueryStages p_queryStage);
        /// <summary>
        /// Source of the event log text appended to step 1 results; it stays null until
        /// EventLogsRequested supplies one, and until then step 1 carries history events only.
        /// </summary>
        private ICollectData m_frmLogger;
        /// <summary>
        /// Created anew by each ActiveAlarmsDataRequested; it sends the alarm table request and
        /// resolves interface descriptions while the reply is formatted.
        /// </summary>
        private IActiveAlarmsModel m_AAModel;
        /// <summary>
        /// Accumulates the active alarms text on the owner's thread and is emptied right after each
        /// successful report, so the same builder is reused across requests.
        /// </summary>
        private StringBuilder m_ActiveAlarmsData;
        /// <summary>
        /// Cancellation flag shared by the worker thread and the UI; it is set only through
        /// OperationCancelled(true) and cleared only by ClearCancelled, so it stays set across
        /// later requests until cleared.
        /// </summary>
        private bool m_Cancel;

        public void SetController(IGetDiagnosticsModelAdapter p_controller)
        {
            this.m_controller = p_controller;
        }

        /// <summary>
        /// Separators used to indent the report: T gives one level and DT, two tab characters,
        /// gives the second level.
        /// </summary>
        readonly string NL = Environment.NewLine;
        readonly char T = '\t';
        readonly string DT = "" + '\t' + '\t';

        public CGetDiagnosticsModelGSS(ISynchronizeInvoke p_synchObject)
        {
            // The worker is created and wired once and all four steps share it, so a request made
            // while it is busy is dropped without notice.
            this.m_worker = new BackgroundWorker();
            m_worker.DoWork += new DoWorkEventHandler(DoWork);
            m_worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(RunWorkerCompleted);
            m_worker.WorkerReportsProgress = true;
            m_worker.WorkerSupportsCancellation = true;

            this.m_synchObject = p_synchObject;

            // Subscribes to the local reflector only if a device manager exists at construction;
            // otherwise this instance never starts steps 1 and 2.
            this.AddEvents();

            this.m_ActiveAlarmsData = new StringBuilder();
        }

        #region Private Functions
        private StringBuilder CollectSystemData()
        {
            // Runs on the worker thread for step 0. Sections are appended in order to one builder;
            // if any property read throws, the exception is logged and the text built so far is
            // still returned, so the report can end part way.
            StringBuilder OutText = new StringBuilder();
            try
            {
                SystemInfo.SysInfo sysinfo = new SystemInfo.SysInfo();

                OutText.Append(GlobalResource.frmInventoryMsg_SysData).Append(NL);
                OutText.Append(GlobalResource.genDateTime + ": ").Append(DateTime.Now).Append(Environment.NewLine);
                OutText.Append(GlobalResource.frmInventoryMsg_NMSInfo + " ").Append(Environment.NewLine);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_Company + ": ").Append(GlobalConsts.WmuxCompany).Append(Environment.NewLine);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_ProductName + ": ").Append(GlobalConsts.SeltaVelName).Append(Environment.NewLine);

                // Version ends with a space and Path starts with a tab, so both appear on one
                // line, for example "Version: x \tPath: y".
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_Version + ": ").Append(sysinfo.PRODVersion.ToString()).Append(" ");
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_Path + ": ").Append(sysinfo.PRODPath.ToString()).Append(NL);

                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_Culture + ": ").Append(sysinfo.OSCulture).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_LongDate + ": ").Append(sysinfo.OSLongDate).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_ShortDate + ": ").Append(sysinfo.OSShortDate).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_ShortTime + ": ").Append(sysinfo.OSShortTime).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_NumSeparator + ": ").Append(sysinfo.OSNumberSeparator).Append(NL);

                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_ProcessDetails + ": ").Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_WorkingSet + ": ").Append(sysinfo.MEMWorkingSet.ToString()).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_MaxWorkingSet + ": ").Append(sysinfo.MEMMaxWorkingSet.ToString()).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_MinWorkingSet + ": ").Append(sysinfo.MEMMinWorkingSet.ToString()).Append(NL);


                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_VirtualMemorySize + ": ").Append(sysinfo.MEMVirtualMemorySize.ToString()).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_PeakVirtualMemorySize + ": ").Append(sysinfo.MEMPeakVirtualMemorySize.ToString()).Append(NL);

                OutText.Append(NL);
                OutText.Append(GlobalResource.frmInventoryMsg_UsedFiles).Append(NL);
                // Info.DAT gets a date and a version from GlobalConsts.m_Info, while Manager.DAT
                // is listed as a heading with no detail lines.
                OutText.Append(T).Append("Info.DAT").Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_Date + ": ").Append(GlobalConsts.m_Info.VersionDate).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_Version + ": ").Append(GlobalConsts.m_Info.Version).Append(NL);
                OutText.Append(T).Append("Manager.DAT").Append(NL);

                OutText.Append(GlobalResource.frmInventoryMsg_References + ": ").Append(NL);
                // Assembly names are appended straight into OutText; a failure there is logged
                // inside CollectReferences and does not stop the remaining sections.
                CollectReferences(OutText);
                
                OutText.Append(NL);
                OutText.Append(GlobalResource.frmInventoryMsg_WorkstationInfo).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_OsName + ": ").Append(sysinfo.OSName.ToString()).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_OSVersion + ": ").Append(sysinfo.OSVersion).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_MachineName + ": ").Append(sysinfo.WSMachineName).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_UserDomainName + ": ").Append(sysinfo.WSUserDomainName).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_UserName + ": ").Append(sysinfo.WSUserName).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_ServicePack + ": ").Append(sysinfo.OSServicePack).Append(NL);
                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_ProductType + ": ").Append(sysinfo.OSProductType).Append(NL);

                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_PCInformation + ": ").Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_Manufacturer + ": ").Append(sysinfo.PCManufacturer.ToString()).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_Model + ": ").Append(sysinfo.PCModel.ToString()).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_SystemType + ": ").Append(sysinfo.PCSystemType.ToString()).Append(NL);
                OutText.Append(DT).Append(GlobalResource.frmInventoryMsg_TotalPhysicalMemory + ": ").Append(sysinfo.PCTotalPhysicalMemory.ToString()).Append(NL);

                OutText.Append(T).Append(GlobalResource.frmInventoryMsg_Drives + ": ").Append(NL);
                // Drive lines appear only when Load reports success; otherwise the Drives heading
                // stands alone.
                if (sysinfo.DiskColl.Load())
                {
                    foreach (SystemInfo.DiskCollection.LogicalDriveInfo s in sysinfo.DiskColl)
                    {
                        OutText.Append(DT).Append(s.Name.ToString()).Append(": ").Append(NL);
                        // The "d" format prints the sizes as whole decimal numbers without group
                        // separators.
                        OutText.Append(DT).Append(T).Append(GlobalResource.frmInventoryMsg_FreeSpace + ": ").Append(s.FreeSpace.ToString("d")).Append(NL);
                        OutText.Append(DT).Append(T).Append(GlobalResource.frmInventoryMsg_Size + ": ").Append(s.Size.ToString("d")).Append(NL);
                    }
                }

                OutText.Append(NL);
                OutText.Append(GlobalResource.frmInventoryMsg_IPAddressList + ": ").Append(NL);
                // IPAddressList is appended as one value with no indentation of its own.
                OutText.Append(sysinfo.IPAddressList).Append(NL);
                OutText.Append(NL);

            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return OutText;
        }
        private void CollectReferences(StringBuilder OutText)
        {
            try
            {
                // Lists the references of the assembly that contains this class, one full name per
                // line, each preceded by a tab.
                Assembly Asm = Assembly.GetExecutingAssembly();
                foreach (AssemblyName Temp in Asm.GetReferencedAssemblies())
                {
                    OutText.Append('\t').Append(Temp.FullName).Append(Environment.NewLine);
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private StringBuilder CollectHistoryEvents(CDeviceReflection p_siteReflector)
        {
            // Runs on the worker thread for step 1 and produces a title line, a tab-separated
            // header and one row per trap, in HistoryEventsList order.
            StringBuilder OutText = new StringBuilder();
            try
            {
                int i = 1;
                string strInterface = string.Empty;
                string strDateTimeStr = string.Empty;


                // A missing reflector or event list yields an empty builder rather than a title
                // with no rows.
                if (p_siteReflector == null ||p_siteReflector.HistoryEventsList == null)
                {
                    return OutText;
                }

                OutText.Append(GlobalResource.frmHistoryEventsTitle + " - " + GlobalResource.genTxt_btnSite + " " + p_siteReflector.Name).Append(NL);
                OutText.Append(GlobalResource.frmHistoryEventsTxt_colIndex).Append(this.T).Append(GlobalResource.genDateTime).Append(this.T).Append(GlobalResource.frmHistoryEventsTxt_colDescription).Append(this.T).Append(GlobalResource.frmHistoryEventsTxt_colInterface).Append(this.T).Append(GlobalResource.frmHistoryEventsTxt_colSeverity).Append(NL);
                foreach (STrap sTrap in p_siteReflector.HistoryEventsList)
                {
                    // Checked before each row; on cancel the rows written so far are returned, so
                    // the caller receives a partial table.
                    if (this.m_Cancel == true)
                    {
                        return OutText;
                    }

                    try
                    {
                        // A conversion failure is ignored, which leaves strDateTimeStr holding the
                        // previous row's value, or empty on the first row.
                        strDateTimeStr = GlobalMethods.GetDateTimeStrNew(sTrap.Time, p_siteReflector.RebootTime);
                    }
                    catch
                    {
                        // do nothing
                    }

                    // retreive string data
                    if (sTrap.Index != 65535 && p_siteReflector.InterfacesTable.ContainsKey(sTrap.Index))
                    {
                        // Only an index other than 65535 that exists in InterfacesTable gets a
                        // name; any other index leaves the interface column empty.
                        strInterface = p_siteReflector.InterfacesTable[sTrap.Index];
                    }
                    else
                    {
                        strInterface = string.Empty;
                    }

                    // Row numbers start at 1 and go up by one for each row written; every field,
                    // severity included, is followed by a tab, for example
                    // "1\t<time>\t<text>\t<interface>\t<severity>\t".
                    OutText.Append(i.ToString()).Append(this.T);
                    OutText.Append(strDateTimeStr.ToString()).Append(this.T);
                    OutText.Append(sTrap.Text).Append(this.T);
                    OutText.Append(strInterface).Append(this.T);
                    OutText.Append((sTrap.Severity.ToString())).Append(this.T);
                    OutText.Append(NL);
                    i = i + 1;
                }
            }

            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return OutText;
        }

        private StringBuilder CollectFormLoggerData()
        {
            try
            {
                // Returns an empty builder when cancelled or when no logger was supplied, and null
                // only when an exception is caught; RunWorkerCompleted checks for null before
                // appending.
                StringBuilder OutText = new StringBuilder();
                if (this.m_Cancel == true || this.m_frmLogger == null)
                {
                    return OutText;
                }

                OutText.Append(GlobalResource.frmInventoryMsg_EventsLog).Append(NL);
                // OperationCancelled is passed as a callback so the logger can query or force the
                // shared m_Cancel flag while it gathers data.
                OutText.Append(m_frmLogger.RetrieveData(this.OperationCancelled));
                OutText.Append(NL);

                return OutText;
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return null;
            }
        }

        private StringBuilder CollectSitesData()
        {
            StringBuilder SitesDataInText = new StringBuilder();
            StringBuilder BLValuesInText = null;

            try
            {
                #region get site data
                // Runs on the worker thread for step 2 and covers only the local site. An empty
                // block, as when the device manager, reflector or product id is missing, makes
                // this method return null, and the controller then receives null data with success
                // true.
                BLValuesInText = CollectBLValues(Link.LocalDeviceReflector, Link.LocalProductId);
                if (BLValuesInText.Length == 0)
                {
                    return null;
                }

                // Exceptions inside CollectBLValues are already caught there, so the catch below
                // guards only these appends.
                SitesDataInText.Append(BLValuesInText);
                SitesDataInText.Append(NL);

                #endregion
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return SitesDataInText;
        }

        private StringBuilder CollectBLValues(CDeviceReflection p_siteReflector, CProductID p_productID)
        {
            StringBuilder OutText = new StringBuilder();
            try
            {
                // Any missing dependency yields an empty builder, which CollectSitesData turns
                // into a null result.
                if (Link.DeviceManager == null || p_siteReflector == null || p_productID == null)
                {
                    return OutText;
                }

                OutText.Append(GlobalResource.frmCnfgMilRTTitle).Append(" - ").Append(p_siteReflector.Name).Append(NL);

                // Pages are written in this fixed order into one builder, and an exception in any
                // page is caught below, so the later pages are skipped while earlier text is kept.
                // For example, a reflector that is not a CGSSReflection leaves the title, the
                // System page and the first GSS lines.
                SystemPageCollect(p_siteReflector, OutText);
                GSSPageCollect(p_siteReflector, OutText);
                ManagementPageCollect(p_siteReflector, OutText);
                InventoryPageCollect(p_siteReflector, p_productID, OutText);
                DateTimePageCollect(p_siteReflector, OutText);
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return OutText;
        }

        private void DateTimePageCollect(CDeviceReflection p_siteReflector, StringBuilder l_builder)
        {
            // Prints the NTP server and offset exactly as SiteConfig holds them, with no
            // conversion here.
            string l_strNTPAddress = p_siteReflector.SiteConfig.NtpServerDt;
            string l_strNTPOffset = p_siteReflector.SiteConfig.OffsetDt;

            l_builder.Append(T).Append(GlobalResource.genDateTime).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblNTPAddress).Append(T).Append(" " + l_strNTPAddress).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblOffset).Append(T).Append(" " + l_strNTPOffset).Append(NL);
        }

        private void InventoryPageCollect(CDeviceReflection p_siteReflector, CProductID p_productID, StringBuilder l_builder)
        {
            // The product name comes from the product id, while hardware and software revisions,
            // MAC address and serial number come from the reflector's ODU object.
            l_builder.Append(T).Append(GlobalResource.frmCnfgMilRTTxt_tpInventory).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblPort3).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_Product).Append(T).Append(" " + p_productID.InventoryName).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_HwVer).Append(T).Append(" " + p_siteReflector.ODUObj.ODUHWRevision).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_SwVer).Append(T).Append(" " + p_siteReflector.ODUObj.ODUSWRevision).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_MACAddress).Append(T).Append(" " + p_siteReflector.ODUObj.ODUMacAddress).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlInventoryMsg_SerialNumber).Append(T).Append(" " + p_siteReflector.ODUObj.ODUSerialNumber).Append(NL);
        }

        private void ManagementPageCollect(CDeviceReflection p_siteReflector, StringBuilder l_builder)
        {
            // IP address, subnet mask and default gateway come first, then the trap destinations
            // and the VLAN values.
            l_builder.Append(T).Append(" " + GlobalResource.frmLoginTxt_lblIP).Append(T).Append(" " + p_siteReflector.IPParamsObj.IPAddress).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSubnetMask).Append(T).Append(" " + p_siteReflector.IPParamsObj.SubnetMask).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblDefaultGateway).Append(T).Append(" " + p_siteReflector.IPParamsObj.DefaultGateway).Append(NL);

            if (p_siteReflector.IPParamsObj.TrapHosts.Count > 0)
            {
                l_builder.Append(T).Append(" " + GlobalResource.genTrapDestination + ":").Append(NL);
                l_builder.Append(T).Append("  " + GlobalResource.genTxt_Index).Append(T).Append(GlobalResource.frmCnfgMilRTTxt_ColumnHeader3).Append(
                    T).Append(T).Append(GlobalResource.frmCnfgMilRTTxt_ColumnHeader4).Append(NL);
                // When any trap host exists, exactly ten rows are written from TrapHosts[0]
                // through TrapHosts[9], each showing its 1-based index; the list must therefore
                // hold at least ten entries, or an index exception ends this page and the pages
                // after it.
                for (int i = 1; i <= 10; i++)
                {
                    l_builder.Append(T).Append("  " + i).Append(T).Append(p_siteReflector.IPParamsObj.TrapHosts[i - 1].IP).Append(T).Append(
                        T).Append(p_siteReflector.IPParamsObj.TrapHosts[i - 1].Port).Append(NL);
                }
            }

            l_builder.Append(T).Append(" " + GlobalResource.frmInventoryMsg_VlanParams).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANId).Append(T).Append((p_siteReflector.VLANIdValue)).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmCnfgMilRTTxt_lblVLANPriority).Append(T).Append((p_siteReflector.VLANPriorityValue)).Append(NL);
        }

        private void GSSPageCollect(CDeviceReflection p_siteReflector, StringBuilder l_builder)
        {
            string l_gssPulseType = string.Empty;
            int l_PulseIndex = 0;

            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTMsg_GSSHeading).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_HssExternalPulses).Append(T).Append(p_siteReflector.HSSState.ExternalPulsesDetectionStatusDisplayValue).Append(NL);
            // The pulse type enum value is used as an index into PulseTypeNames, so each enum
            // value needs an entry at that position; an out-of-range value throws and ends the
            // page.
            l_PulseIndex = (int)p_siteReflector.HSSState.ExternalPulseType;
            l_gssPulseType = GlobalConsts.PulseTypeNames[l_PulseIndex];
            l_builder.Append(T).Append("  " + GlobalResource.frmInventoryMsg_Rfp).Append(T).Append(T).Append(T).Append(l_gssPulseType).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.ctlRadioInterfaceTxt_lblTxRatioF + ": ").Append(p_siteReflector.AtddMasterObj.DesiredRealDisplayValue).Append(NL);
            // The remaining GSS values need the reflector to be a CGSSReflection; the cast throws
            // InvalidCastException otherwise, after the lines above have already been appended.
            l_builder.Append(T).Append("  " + GlobalResource.frmGSSTxPhase + ": ").Append(((CGSSReflection)p_siteReflector).GSSTxPhaseDisplay).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.GSSTime + ": ").Append(((CGSSReflection)p_siteReflector).GSSTime).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.GSSLatitude + ": ").Append(((CGSSReflection)p_siteReflector).GSSLatitude).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.GSSLongitude + ": ").Append(((CGSSReflection)p_siteReflector).GSSLongitude).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.GSSMSLAltitude + ": ").Append(((CGSSReflection)p_siteReflector).GSSAltitude).Append(NL);
            l_builder.Append(T).Append("  " + GlobalResource.GSSNumberSatellitesUsed + ": ").Append(((CGSSReflection)p_siteReflector).GSSNumOfSatellites).Append(NL);
        }

        private void SystemPageCollect(CDeviceReflection p_siteReflector, StringBuilder l_builder)
        {
            l_builder.Append(T).Append(GlobalResource.LinkWizTxt_wpSystemHeading).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysName).Append(T).Append(p_siteReflector.
                SiteConfig.SysName).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysDescription).Append(T)
                .Append(p_siteReflector.SiteConfig.SysDescription).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysObjectID).Append(T).Append(p_siteReflector.
                SysObejctId).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysContact).Append(T).Append(p_siteReflector.
                SiteConfig.SysContact).Append(NL);

            // Uptime is formatted by UpTimeConverter with null for the other three arguments, and
            // the result's ToString is appended.
            l_builder.Append(T).Append(" " + GlobalResource.frmCnfgMilRTTxt_lblSysUpTime).Append(T).Append(new UpTimeConverter()
                .Convert(p_siteReflector.SiteConfig.SysUptime, null, null, null).ToString()).Append(NL);
            l_builder.Append(T).Append(" " + GlobalResource.ctlRadioInterfaceTxt_lblTitleLocation).Append(T).Append(p_siteReflector.Name).Append(NL);
        }

        private StringBuilder CollectActiveAlarms()
        {
            // Runs on the worker thread for step 3 and only starts the asynchronous table request;
            // the reply is handled by TableAsynchResponse or BLNoResponse. When cancelled, no
            // request is sent, so neither handler fires and the adapter events stay attached until
            // the next request or Dispose.
            if (this.m_Cancel == false)
            {
                this.m_AAModel.GetActiveAlarmsTableAsynch(GlobalConsts.eCommunityType.wmPrivate);
            }

            // This empty builder is discarded, because RunWorkerCompleted returns early for step
            // 3.
            return new StringBuilder();
        }
        #endregion
        #region Event Handlers

		#region Active Alarms
        private void AddEvents()
        {
            try
            {
                // The check is on Link.DeviceManager, but the handlers attach to
                // Link.LocalDeviceReflector; a failure is logged and leaves the instance without
                // those subscriptions.
                if (Link.DeviceManager != null)
                {
                    Link.LocalDeviceReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                    Link.LocalDeviceReflector.FailedGetData += new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private void RemoveEvents()
        {
            try
            {
                if (Link.DeviceManager != null)
                {
                    // Removing with a new delegate works because delegates compare equal when
                    // their target and method match.
                    Link.LocalDeviceReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                    Link.LocalDeviceReflector.FailedGetData -= new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                }

                // Also detaches the active alarms handlers in case an alarm request is still
                // pending.
                this.RemoveAAEvents();
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private void AddAAEvents()
        {
            if (Link.DeviceManager == null)
            {
                return;
            }

            // Detaching first keeps a single subscription when alarms are requested again before
            // the previous reply arrives; removing a handler that is not attached has no effect.
            this.RemoveAAEvents();

            Link.DeviceManager.CLAdapter.TableAsynchResponse += new System.EventHandler<WmuxCommonCS.ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(this.TableAsynchResponse);
            Link.DeviceManager.CLAdapter.BLNoResponse +=new EventHandler<NoResponseEventArgs>(this.BLNoResponse);
        }

        private void BLNoResponse(object sender, NoResponseEventArgs e)
        {
            // Re-posts itself to the owner's thread, so the stage check and the controller call
            // below always run there.
            if (this.m_synchObject.InvokeRequired)
            {
                this.m_synchObject.BeginInvoke(new EventHandler<NoResponseEventArgs>(this.BLNoResponse), new object[] { sender, e });
                return;
            }

            // Only a missed active alarms table reply is handled; other stages are ignored and
            // leave the subscriptions in place.
            if (e.QueryStage == GlobalConsts.eQueryStages.GetActiveAlarmsTable)
            {
                // Step 3 with no data and success false reports the failed alarm request, after
                // which the handlers for this one reply are removed.
                this.m_controller.ResponseData(null, 3, false);
                this.RemoveAAEvents();
            }
        }

        private void TableAsynchResponse(object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            try
            {
                // The adapter event is shared with other queries, so replies for any other stage
                // are skipped before any marshalling.
                if (e.QueryStage != GlobalConsts.eQueryStages.GetActiveAlarmsTable)
                {
                    return;
                }

                if (e.MessageData == null)
                {
                    // A null table counts as a failure: it is marshalled to the owner's thread and
                    // reported as step 3 with success false.
                    if (this.m_synchObject.InvokeRequired)
                    {
                        this.m_synchObject.BeginInvoke(new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(this.TableAsynchResponse), new object[] { sender, e });
                        return;
                    }

                    this.m_controller.ResponseData(null, 3, false);
                    this.RemoveAAEvents();
                }
                else
                {
                    if (this.m_synchObject.InvokeRequired)
                    {
                        #region send data to invoked thread
                        // Before marshalling, the entries are copied into a new dictionary that
                        // replaces e.MessageData, so the posted call reads this copy rather than
                        // the dictionary the sender passed in.
                        Dictionary<int, SNMPVariables> tmpDictionary = new Dictionary<int, SNMPVariables>(e.MessageData.Count);

                        foreach (int index in e.MessageData.Keys)
                        {
                            tmpDictionary.Add(index, e.MessageData[index]);
                        }

                        e.MessageData = tmpDictionary;

                        this.m_synchObject.BeginInvoke(new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(this.TableAsynchResponse), new object[] { sender, e });
                        #endregion
                    }
                    else
                    {
                        // Runs on the owner's thread: writes a title with the local site's name,
                        // then one tab-separated row per alarm.
                        this.m_ActiveAlarmsData.Append(GlobalResource.frmActiveAlarmsTitle).Append(" - ").Append(GlobalResource.genTxt_btnSite).Append(" ").Append(Link.LocalDeviceReflector.Name).Append(this.NL);

                        foreach (SNMPVariables sVariables in e.MessageData.Values)
                        {
                            // Each row's variables are read by position: 0 is the time, 1 the
                            // text, 2 an interface value resolved through m_AAModel for the
                            // reply's community, and 3 an integer cast to eTrapType to print its
                            // name.
                            this.m_ActiveAlarmsData.Append(GlobalMethods.GetDateTimeStr(sVariables[0].Value)).Append(this.T);
                            this.m_ActiveAlarmsData.Append(sVariables[1].Value).Append(this.T);
                            this.m_ActiveAlarmsData.Append(this.m_AAModel.GetInterfaceDescription(sVariables[2].Value, e.Community)).Append(this.T);
                            this.m_ActiveAlarmsData.Append(((GlobalConsts.eTrapType)System.Convert.ToInt32(sVariables[3].Value)).ToString()).Append(this.T);
                            this.m_ActiveAlarmsData.Append(Environment.NewLine);
                        }
                        
                        this.m_ActiveAlarmsData.Append(Environment.NewLine);
                        // The controller receives the shared builder itself, which is emptied
                        // right after this call returns, so it must copy or consume the text
                        // during ResponseData.
                        this.m_controller.ResponseData(this.m_ActiveAlarmsData, 3, true);
                        this.RemoveAAEvents();
                        this.m_ActiveAlarmsData.Remove(0, this.m_ActiveAlarmsData.Length);
                    }
                }
            }
            catch (Exception exc)
            {
                // Any error while handling an alarm reply, a bad row included, is reported as a
                // failed step 3 and ends the subscription.
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                this.m_controller.ResponseData(null, 3, false);
                this.RemoveAAEvents();
            }
        }

        private void RemoveAAEvents()
        {
            if (Link.DeviceManager == null)
            {
                return;
            }

            Link.DeviceManager.CLAdapter.TableAsynchResponse -= new System.EventHandler<WmuxCommonCS.ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(this.TableAsynchResponse);
            Link.DeviceManager.CLAdapter.BLNoResponse -= new EventHandler<NoResponseEventArgs>(this.BLNoResponse);
        }
		#endregion

        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                // Re-posts to the owner's thread so the worker is started from there;
                // BackgroundWorker raises RunWorkerCompleted through the synchronization context
                // that is current when RunWorkerAsync is called.
                if (this.m_synchObject != null && m_synchObject.InvokeRequired == true)
                {
                    m_synchObject.BeginInvoke(new SiteReflector_UpdatedDelegate(LocalSiteReflector_DataUpdated), new object[] { p_queryStage });
                    return;
                }

                #region display eventlog handling
                if (p_queryStage == GlobalConsts.eQueryStages.GetHistoryEvents)
                {
                    // Step 1 carries no collect method because DoWork builds the history events
                    // itself in its case 1.
                    MyArguments args = new MyArguments();
                    args.Step = 1;
                    // If the worker is busy with another step, this update is dropped and the
                    // controller gets no step 1 response.
                    if (m_worker != null && !m_worker.IsBusy)
                    {
                        this.m_worker.RunWorkerAsync(args);
                    }
                }
                #endregion

                #region display inventory files data
                // The SetSignalQuality stage is what starts step 2, which collects the local
                // site's configuration pages.
                if (p_queryStage == GlobalConsts.eQueryStages.SetSignalQuality)
                {
                    MyArguments args = new MyArguments();
                    args.CollectDataAssingMethod = new Func<StringBuilder>(this.CollectSitesData);
                    args.Step = 2;
                    if (m_worker != null && !m_worker.IsBusy)
                    {
                        this.m_worker.RunWorkerAsync(args);
                    }
                }
                #endregion
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private void SiteReflector_FailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.m_synchObject != null && m_synchObject.InvokeRequired == true)
                {
                    m_synchObject.BeginInvoke(new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteReflector_FailedGetData), new object[] { p_communityType, p_queryStage });
                    return;
                }

                // Maps the failed stage to its step, history events to step 1 and signal quality
                // to step 2, each reported with null data and success false; other stages are
                // ignored.
                if (p_queryStage == GlobalConsts.eQueryStages.GetHistoryEvents)
                {
                    this.m_controller.ResponseData(null, 1, false);
                }

                if (p_queryStage == GlobalConsts.eQueryStages.SetSignalQuality)
                {
                    this.m_controller.ResponseData(null, 2, false);
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        #endregion

        #region interface methods implementations
        public void Dispose()
        {
            // Detaching and nulling the worker makes every later request skip it through the null
            // checks; calling Dispose again only repeats the event removal, which then has no
            // effect.
            if (m_worker != null)
            {
                this.m_worker.DoWork -= new DoWorkEventHandler(this.DoWork);
                this.m_worker.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(this.RunWorkerCompleted);
                this.m_worker.Dispose();
                this.m_worker = null;
            }

            this.RemoveEvents();
        }

        public void SystemDataRequested()
        {
            // Step 0 needs no device data, so the worker starts right away; the request is skipped
            // without notice if the worker is busy or disposed.
            MyArguments args = new MyArguments();
            args.CollectDataAssingMethod = new Func<StringBuilder>(this.CollectSystemData);
            args.Step = 0;
            if (m_worker != null && !m_worker.IsBusy)
            {
                this.m_worker.RunWorkerAsync(args);
            }
        }

        public void EventLogsRequested(ICollectData p_frmLogger)
        {
            // Only stores the logger and raises the LoadEventsLog interrupt; the step 1 collection
            // starts later in LocalSiteReflector_DataUpdated when the reflector reports
            // GetHistoryEvents. Link.DeviceManager must be non-null when this is called.
            this.m_frmLogger = p_frmLogger;
            Link.DeviceManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.LoadEventsLog, null, GlobalConsts.eCommunityType.wmPrivate);
        }

        public void SitesDataRequested()
        {
            // Only raises UpdateLinkStatus; the step 2 collection is started by a SetSignalQuality
            // update from the local reflector. Link.DeviceManager must be non-null here.
            Link.DeviceManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.UpdateLinkStatus, null, GlobalConsts.eCommunityType.wmPrivate);
        }

        public void ActiveAlarmsDataRequested()
        {
            if (Link.DeviceManager == null)
            {
                return;
            }

            // A fresh model is made for each request, and the reply handlers are attached before
            // the worker sends the request, so a fast reply is not missed.
            this.m_AAModel = new CActiveAlarmsModel();
            this.AddAAEvents();
			
            MyArguments args = new MyArguments();
            args.CollectDataAssingMethod = new Func<StringBuilder>(this.CollectActiveAlarms);
            args.Step = 3;
            if (this.m_worker != null && !this.m_worker.IsBusy)
            {
                this.m_worker.RunWorkerAsync(args);
            }
        }

        public void SpectrumDataRequested()
        {
            // Spectrum, monitor, PM, HSS Ethernet and link data are not offered by this model;
            // each of these requests throws.
            throw new Exception("Unsupported data requested");
        }

        public void MonitorDataRequested(int p_monitorInterval)
        {
            throw new Exception("Unsupported data requested");
        }

        public void PMDataRequested()
        {
            throw new Exception("Unsupported data requested");
        }

        public void HssEthernetDataRequested()
        {
            throw new Exception("Unsupported data requested");
        }

        public void LinkDataRequested()
        {
            throw new Exception("Unsupported data requested");
        }
        #endregion
        #region Work Thread
        private void RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                // Result is set only when DoWork finished without a caught exception; otherwise it
                // is null, nothing is reported, and the controller gets no answer for that
                // request.
                if (e.Result is MyArguments)
                {
                    MyArguments resArg = e.Result as MyArguments;

                    // Step 3 results are empty, since the alarm text is reported by
                    // TableAsynchResponse instead.
                    if (resArg.Step == 3)
                    {
                        return;
                    }

                    // Display event logs in case of Not Canceled 
                    if (resArg.Step == 1 && this.m_frmLogger != null)
                    {
                        // The event log is gathered here in the completion handler rather than in
                        // DoWork, and appended after the history events.
                        StringBuilder formLoggerData = CollectFormLoggerData();

                        if (formLoggerData != null)
                        {
                            resArg.Data.Append(formLoggerData);
                        }
                    }

                    // Steps 0, 1 and 2 are always reported with success true, even when the data
                    // is partial, empty or, for step 2, null.
                    this.m_controller.ResponseData(resArg.Data, resArg.Step, true);
                }
            }
            catch (Exception exc) 
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private void DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                // A missing or foreign argument leaves e.Result null, which RunWorkerCompleted
                // ignores.
                if (e.Argument is MyArguments == false)
                {
                    return;
                }

                MyArguments args = e.Argument as MyArguments;
                MyArguments outArgs = new MyArguments();
                StringBuilder ItemsInText = new StringBuilder();
                StringBuilder ConfigItemsInText = new StringBuilder();

                switch (args.Step)
                {
                    case 1:
                        // Without a device manager step 1 still reports, carrying only a blank
                        // builder.
                        if (Link.DeviceManager != null)
                        {
                            ItemsInText = this.CollectHistoryEvents(Link.LocalDeviceReflector);
                            ItemsInText.Append(this.NL);
                        }

                        // ConfigItemsInText is always empty here, so the append leaves the history
                        // text unchanged.
                        outArgs.Data = ItemsInText.Append(ConfigItemsInText);
                        outArgs.Step = args.Step;
                        e.Result = outArgs;
                        break;

                    default:
                        // Steps 0, 2 and 3 run the method stored in CollectDataAssingMethod; a
                        // step without one throws, the exception is logged, and no result is
                        // delivered.
                        outArgs.Data = args.CollectDataAssingMethod();
                        outArgs.Step = args.Step;
                        e.Result = outArgs;
                        break;
                }

                // CancelAsync only sets CancellationPending after the work is done; e.Cancel is
                // never set, so the result is still delivered and reading e.Result does not throw.
                this.m_worker.CancelAsync();
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        #endregion

        #region rupdating the output text file

        public bool OperationCancelled(bool p_forceCancel)
        {
            // Passing true forces cancellation, while passing false only reads the flag and never
            // clears it.
            if (p_forceCancel == true)
            {
                this.m_Cancel = true;
            }
            return this.m_Cancel;
        }

        /// <remarks>
        /// return true if user canceled operation, pressed cancel button
        /// </remarks>
        public bool IsCancelledOperation()
        {
            // Reads the same flag that OperationCancelled(false) returns.
            return this.m_Cancel;
        }

        public void ClearCancelled()
        {
            // Call this before a new collection if the previous one was cancelled, because
            // CollectHistoryEvents, CollectFormLoggerData and CollectActiveAlarms stop early while
            // the flag is set.
            this.m_Cancel = false;
        }
        #endregion

    }
}
