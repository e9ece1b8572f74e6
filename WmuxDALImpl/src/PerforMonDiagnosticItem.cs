/*
 * Gathers performance-monitoring tables from each selected device in DesiredCpesList and appends
 * them as delimited text. CollectSiteInformation walks the list by _deviceCounter. It skips
 * unselected devices, devices without PM support, and remote CPEs that are not registered,
 * disabled or waiting for DPP. For each remaining device, CollectAllPerfMonDataReq requests one
 * table for each entry in that device's AvailablePmOptions, in turn. The two methods continue only
 * from their own branches or callbacks, so the walk ends when the counter passes the last entry or
 * the manager reports cancellation. The file is then written and completion reported.
 */
namespace WmuxDALImpl
{
    using System;
    using Caliburn.Micro;
    using LogoFX.Async;
    using WmuxCommonCS;
    using WmuxDALCommon.Converters;
    using WmuxDALIntefaces;

    internal class PerforMonDiagnosticItem : DiagnosticItemBase
    {
        /// <summary>
        /// This is the index of the next PM option to request for the current device; it is reset
        /// to 0 before each device.
        /// </summary>
        private int _pmAvailablePmOptionsIndex;

        public PerforMonDiagnosticItem()
            : base(GlobalResource.frmInventoryMsg_PM)
        {
        }

        
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;

            _isCollectDataFinished = false;
            ErrorString = string.Empty;
            OperationStatus = false;

            CreateDiagnosticItemHeader();
            var currentDevice = DiagnosticManagerBase.DesiredCpesList[0].Device;
            // If the first device is unreachable, no file is written; the item reports success and
            // flags the run as having empty data.
            if (currentDevice.IsAccessible)
            {
                _deviceCounter = 0;
                CollectSiteInformation();
            }
            else
            {
                IsCollectDataFinished = true;
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
                SendFinishReport(_reportCallback);
            }
        }

        private void CollectSiteInformation()
        {
            if (DiagnosticManagerBase.IsCanceled || _deviceCounter > DiagnosticManagerBase.DesiredCpesList.Count - 1)
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
            }
            else
            {
                IDevice currentDevice = DiagnosticManagerBase.DesiredCpesList[_deviceCounter].Device;
                _deviceCounter++;

                if (!DiagnosticManagerBase.DesiredCpesList[_deviceCounter - 1].IsSelected)
                    CollectSiteInformation();
                else
                if (!currentDevice.Support.PmSupported)
                    CollectSiteInformation();
                else
                    if (currentDevice is ICpeRemote &&
                        ((ICpe)currentDevice).LinkState != BLConsts.eCpeStates.CPE_REGISTERED &&
                        ((ICpe)currentDevice).LinkState != BLConsts.eCpeStates.CPE_DISABLED &&
                        ((ICpe)currentDevice).LinkState != BLConsts.eCpeStates.CPE_WAIT_DPP)
                        CollectSiteInformation();
                    else
                    {
                        _pmAvailablePmOptionsIndex = 0;
                        CollectAllPerfMonDataReq(currentDevice);
                    }
            }
        }

        private void CollectAllPerfMonDataReq(IDevice currentDevice)
        {
            IPerfMonitorManager pMM =
                        IoC.Get<IDataAccess>().DataLayer.GetPerfMonitorManager(currentDevice);
            // The option is selected before the index advances. For example, with 3 options the
            // requests use indices 0, 1 and 2, and after the third response the index is 3, so the
            // walk moves to the next device.
            pMM.MonitorSite = pMM.AvailablePmOptions[_pmAvailablePmOptionsIndex];
            _pmAvailablePmOptionsIndex++;

            pMM.GetFullRawDataTable(up =>
            {
                // On a failed response the error is logged and the device's remaining options are
                // abandoned; the walk moves to the next device.
                if (up == null || up.Error != null || up.Responce == null)
                {
                    WmuxCommonCS.ErrorLogger.AddToLog("PerforMonDiagnosticItem::CollectAllPerfMonDataReq::GetFullRawDataTable Error CallBack");
                    CollectSiteInformation();
                }
                else
                {
                    // Each table is preceded by its own title, which names the device and the
                    // option just requested.
                    m_mainStringBuilder.Append(TableTitle(currentDevice, pMM.MonitorSite))
                                       .Append(up.Responce);
                    if (_pmAvailablePmOptionsIndex < pMM.AvailablePmOptions.Count)
                        CollectAllPerfMonDataReq(currentDevice);
                    else
                        CollectSiteInformation();
                }
            }, m_delimeter);
        }

        /// <summary>
        /// Returns "PM Statistics of &lt;device title&gt; - &lt;name&gt;, &lt;site&gt;:" framed by
        /// newlines, with the site text produced by the enum converter.
        /// </summary>
        private string TableTitle(IDevice currentDevice, PerfMonSite perfMonSite)
        {
            string type = _settings.GetDeviceTitle(currentDevice);
            var perfMonSiteEnumConverter = new PerfMonSiteEnumToStringConverter();
            string titleSitePM =
                string.Format("PM Statistics of {0} - {1}, {2}:", type, currentDevice.Name,
                                                                  perfMonSiteEnumConverter.Convert(perfMonSite, null,
                                                                                                   null, null));
            return Environment.NewLine + titleSitePM + Environment.NewLine;
        }
    }
}
