/*
 * Produces the system data section of the diagnostics output. It covers the application version
 * and path, OS regional formats, process memory figures, data-file versions, referenced
 * assemblies, workstation and PC details, drive sizes and IP addresses. Everything is gathered
 * synchronously, with no device queried. CollectDataFromDevices builds the text, appends it to the
 * item's main builder, writes it to file and reports back within one call.
 */
using System;
using System.Text;
using WmuxCommonCS;
using LogoFX.Async;
using WmuxResources = WmuxCommonCS.GlobalResource;
using System.Reflection;

namespace WmuxDALImpl
{
    class SystemDiagnosticItem : DiagnosticItemBase
    {
        #region Data Members

        /// <summary>
        /// Indentation helpers: T indents one level under a heading, DT two levels.
        /// </summary>
        readonly string NL = Environment.NewLine;
        readonly char T = '\t';
        readonly string DT = '\t'.ToString() + '\t';
        #endregion

        #region C'Tor

        public SystemDiagnosticItem() : base("System Data")
        {
        }
        #endregion

        #region Public Members

        /// <summary>
        /// Unlike the site item, the callback goes straight to SendFinishReport, because no
        /// asynchronous step is pending; OperationStatus holds whatever WriteDataToFile returned.
        /// </summary>
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _deviceCounter = 0;
            _isCollectDataFinished = false;
            ErrorString = String.Empty;
            OperationStatus = false;
            CollectSystemInformation();
            SendFinishReport(resultCallback);
        }

        #endregion

        #region Help Members

        void CollectSystemInformation()
        {
            // The text is appended before writing, so the file receives it in the same call.
            AnalizeReceavedData();
            OperationStatus = WriteDataToFile();
        }

        void AnalizeReceavedData()
        {
            m_mainStringBuilder.Append(CollectSystemData().ToString());
        }

        /// <summary>
        /// Fills its own builder, so a failure part way through keeps the text gathered up to that
        /// point; the exception is logged and the partial text is returned.
        /// </summary>
        StringBuilder CollectSystemData()
        {
            StringBuilder OutText = new StringBuilder();
            try
            {
               // One SysInfo instance supplies every system value below; if reading any of them
               // throws, the catch skips all remaining sections.
               var  SysInfoStructure = new SystemInfo.SysInfo();
                
               // information sequence must be according to list box order in "frmInventory" form
               
               OutText.Append(WmuxResources.frmInventoryMsg_SysData).Append(NL);
               // DateTime.Now is formatted with the current culture.
               OutText.Append(WmuxResources.genDateTime + ": ").Append(DateTime.Now).Append(Environment.NewLine);
               
               //NMS information
               OutText.Append(WmuxResources.frmInventoryMsg_NMSInfo + " ").Append(Environment.NewLine);
               // The application's company and product name constants.
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_Company + ": ").Append(GlobalConsts.WmuxCompany).Append(Environment.NewLine);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_ProductName + ": ").Append(GlobalConsts.SeltaVelName).Append(Environment.NewLine);
               // The version is followed by a space, not a line break, so the path shares its
               // line.
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_Version + ": ").Append(SysInfoStructure.PRODVersion.ToString()).Append(" ");
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_Path + ": ").Append(SysInfoStructure.PRODPath.ToString()).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_Culture + ": ").Append(SysInfoStructure.OSCulture).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_LongDate + ": ").Append(SysInfoStructure.OSLongDate).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_ShortDate + ": ").Append(SysInfoStructure.OSShortDate).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_ShortTime + ": ").Append(SysInfoStructure.OSShortTime).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_NumSeparator + ": ").Append(SysInfoStructure.OSNumberSeparator).Append(NL);
               //for the process
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_ProcessDetails + ": ").Append(NL);
               // Process memory values, written two levels deep under the process heading.
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_WorkingSet + ": ").Append(SysInfoStructure.MEMWorkingSet.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_MaxWorkingSet + ": ").Append(SysInfoStructure.MEMMaxWorkingSet.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_MinWorkingSet + ": ").Append(SysInfoStructure.MEMMinWorkingSet.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_VirtualMemorySize + ": ").Append(SysInfoStructure.MEMVirtualMemorySize.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_PeakVirtualMemorySize + ": ").Append(SysInfoStructure.MEMPeakVirtualMemorySize.ToString()).Append(NL);
               OutText.Append(NL); // END -NMS part
               
               // for the .DAT files

               OutText.Append(WmuxResources.frmInventoryMsg_UsedFiles).Append(NL);
               OutText.Append(T).Append("Info.DAT").Append(NL);
               // Date and version of the info data file come from the global m_Info object.
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_Date + ": ").Append(GlobalConsts.m_Info.VersionDate).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_Version + ": ").Append(GlobalConsts.m_Info.Version).Append(NL);
               OutText.Append(T).Append("Manager.DAT").Append(NL);
               
               // References
               OutText.Append(WmuxResources.frmInventoryMsg_References + ": ").Append(NL);
               // CollectReferences has its own try/catch, so a failure while listing references is
               // logged there and the workstation section still follows.
               CollectReferences(OutText);

               OutText.Append(NL);

               // Work station information

               OutText.Append(WmuxResources.frmInventoryMsg_WorkstationInfo).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_OsName + ": ").Append(SysInfoStructure.OSName.ToString()).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_OSVersion + ": ").Append(SysInfoStructure.OSVersion).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_MachineName + ": ").Append(SysInfoStructure.WSMachineName).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_UserDomainName + ": ").Append(SysInfoStructure.WSUserDomainName).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_UserName + ": ").Append(SysInfoStructure.WSUserName).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_ServicePack + ": ").Append(SysInfoStructure.OSServicePack).Append(NL);
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_ProductType + ": ").Append(SysInfoStructure.OSProductType).Append(NL);
               // for PC information
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_PCInformation + ": ").Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_Manufacturer + ": ").Append(SysInfoStructure.PCManufacturer.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_Model + ": ").Append(SysInfoStructure.PCModel.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_SystemType + ": ").Append(SysInfoStructure.PCSystemType.ToString()).Append(NL);
               OutText.Append(DT).Append(WmuxResources.frmInventoryMsg_TotalPhysicalMemory + ": ").Append(SysInfoStructure.PCTotalPhysicalMemory.ToString()).Append(NL);
               // for the disks
               OutText.Append(T).Append(WmuxResources.frmInventoryMsg_Drives + ": ").Append(NL);
               // Drives are listed only when the collection loads; otherwise the heading is left
               // with no entries.
               if (SysInfoStructure.DiskColl.Load())
               {
                   foreach (SystemInfo.DiskCollection.LogicalDriveInfo LogicalDriveInfo in SysInfoStructure.DiskColl)
                   {
                       // Each drive gets its name, then free space and size one level deeper.
                       OutText.Append(DT).Append(LogicalDriveInfo.Name.ToString()).Append(": ").Append(NL);
                       OutText.Append(DT).Append(T).Append(WmuxResources.frmInventoryMsg_FreeSpace + ": ").Append(LogicalDriveInfo.FreeSpace.ToString("d")).Append(NL);
                       OutText.Append(DT).Append(T).Append(WmuxResources.frmInventoryMsg_Size + ": ").Append(LogicalDriveInfo.Size.ToString("d")).Append(NL);
                   }
               }
               OutText.Append(NL);
               // IP Address
               OutText.Append(WmuxResources.frmInventoryMsg_IPAddressList + ": ").Append(NL);
               // The whole IP list is appended as a single value.
               OutText.Append(SysInfoStructure.IPAddressList).Append(NL);
               OutText.Append(NL); // END - Work station part
            }
            catch (Exception ex)
            {
                // Logs the stack trace and message without rethrowing, so the item still writes
                // and reports.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return OutText;
        }

        /// <summary>
        /// Lists the full names of assemblies referenced by the assembly holding this code, one per
        /// tab-indented line under the References heading.
        /// </summary>
        private void CollectReferences(StringBuilder OutText)
        {
            try
            {
                AssemblyName[] refArray = Assembly.GetExecutingAssembly().GetReferencedAssemblies();
                foreach (AssemblyName assemblyName in refArray)
                {
                    OutText.Append('\t').Append(assemblyName.FullName).Append(Environment.NewLine);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        } 
        #endregion

    
    }
}
