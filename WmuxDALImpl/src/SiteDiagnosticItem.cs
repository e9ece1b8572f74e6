/*
 * Builds the site configuration section of the diagnostics output by querying the main device and
 * then each selected CPE in the shared desired-device list. Each device's requests are queued as
 * actions. CollectSiteInformation dequeues and fires one, and the response handler checks and
 * stores the data and calls CollectSiteInformation again, so only one request is in flight at a
 * time. When a device's queue drains, its header and analysis text are appended and the next
 * device is loaded. After the last device, or on cancel, the gathered text is written to file and
 * the result callback is sent.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxDALIntefaces;
using WmuxCommonCS;
using LogoFX.Async;
using WmuxResources = WmuxCommonCS.GlobalResource;
using WmuxDALImpl.Classes.GetDiagnostic;
using LogoFX.Data;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALImpl
{
    /// <summary>
    /// Relies on DiagnosticManagerBase.DesiredCpesList being filled before CollectDataFromDevices:
    /// entry 0 is the main device, and later entries are treated as CPEs.
    /// </summary>
    class SiteDiagnosticItem : DiagnosticItemBase
    {
        #region Consts/Enums

        /// <summary>
        /// Status words that BreakAndEnter appends to ErrorString for a device.
        /// </summary>
        const string WRONG_DATA = "Wrong Data";
        const string TIMEOUT = "Timeout";
        const string UNREACHABLE = "Unreachable";

        #endregion

        #region Data Members

        /// <summary>
        /// Device whose requests are in flight; the response handlers use it for names and headers.
        /// </summary>
        IDevice _currentDevice = null;
        /// <summary>
        /// Replaced by each GetConfigData response. CPE VLAN, QoS and auto-realignment pages are
        /// then added into that same dictionary with Add, which throws on a repeated key, so each
        /// page is queued at most once per device.
        /// </summary>
        Dictionary<BLConsts.eConfigPages, IModel> _fullSiteData = null;
        /// <summary>
        /// Pending requests of the current device; when it is empty, a handler knows the device's
        /// data is complete.
        /// </summary>
        Queue<Action> _siteInformationQueries = null;
        /// <summary>
        /// Discovery table of a sync main device; when present, it is appended after the main
        /// device's analysis.
        /// </summary>
        ITableDataList<IHssDiscoveryItem> _discoveryData = null;
        /// <summary>
        /// RADIUS data is read for the main device only; CPE analysis does not receive it.
        /// </summary>
        RadiusAuthentication _radiusAutentication = null;

        #endregion

        #region Properties

        public IDevice MainDevice
        {
            // Needs a non-empty desired list, since it reads entry 0 on every access.
            get { return DiagnosticManagerBase.DesiredCpesList[0].Device; }
        }

        public bool LinkStateIsRegisteredOrRegPassive
        {
            // Operational counts as well. A current device that is not a CPE gives false, which
            // keeps the VLAN, QoS and auto-realignment requests off for it.
            get
            {
                var cpe = _currentDevice as ICpe;
                if (cpe 
                    == null)
                    return false;
                return cpe.LinkState == BLConsts.eCpeStates.Registered ||
                    cpe.LinkState == BLConsts.eCpeStates.RegistrationPassive ||
                    cpe.LinkState == BLConsts.eCpeStates.Operational;
            }
        }

        bool VlanEnabled
        {
            // VLAN pages are requested only under main devices other than the direct-CPE and PtP
            // types tested here, with VLAN support and a CPE in a registered, passive or
            // operational state.
            get 
            {
                if (MainDevice is ICpeDirect || MainDevice is IBtsPtp || MainDevice is ICpePtp)
                    return false;
                return MainDevice.Support.VlanSuppoted && MainDevice.Support.VlanSuppoted && LinkStateIsRegisteredOrRegPassive; 
            } 
        }

        bool QosEnabled
        {
            // Same rule as VlanEnabled, but gated on asymmetric support.
            get 
            {
                if (MainDevice is ICpeDirect || MainDevice is IBtsPtp || MainDevice is ICpePtp)
                    return false; 
                return MainDevice.Support.AsymmetricSupported && MainDevice.Support.AsymmetricSupported && LinkStateIsRegisteredOrRegPassive;
            }
        }
        bool IsAutoRealignmentEnabled
        {
            // Unlike VLAN and QoS, this needs a sector or PtP main device, and support on both the
            // main device and the current CPE.
            get 
            {
                return (MainDevice is IBtsSector || MainDevice is IBtsPtp || MainDevice is ICpePtp) && MainDevice.Support.AutoReAlignmentSupported
                        && _currentDevice.Support.AutoReAlignmentSupported && LinkStateIsRegisteredOrRegPassive;
            }
        }

        #endregion

        #region C'Tor

        public SiteDiagnosticItem() : base("Site Configuration")
        {
            _fullSiteData = new Dictionary<BLConsts.eConfigPages, IModel>();
            _siteInformationQueries = new Queue<Action>();
        }

        #endregion

        #region Public Members

        /// <summary>
        /// The callback is kept in _reportCallback because the finish report is sent later, from
        /// inside an asynchronous response.
        /// </summary>
        public override void CollectDataFromDevices(ResultCallback<bool> resultCallback)
        {
            _reportCallback = resultCallback;
            _deviceCounter = 0;
            _isCollectDataFinished = false;
            ErrorString = String.Empty;
            OperationStatus = false;

            CreateDiagnosticItemHeader();
            // An unreachable main device ends the item at once with no device queried. It sets the
            // shared IsEmptyData flag, which the manager turns into an N/A status.
            if (!MainDevice.IsAccessible)
            {
                IsCollectDataFinished = true;
                DiagnosticManagerBase.IsEmptyData = true;
                OperationStatus = true;
                SendFinishReport(_reportCallback);
                return;
            }
            // Main-device requests are queued first. Config data is always queued; link detection
            // and RADIUS data only when a BTS supports them; the discovery length only for sync
            // devices.
            FillBtsSiteRequests();

            if (MainDevice is ISyncDevice)
                FillSyncSiteRequests();
            
            // _deviceCounter is 0 here, so this loads the main device itself, and the counter then
            // points at the first CPE.
            _currentDevice = DiagnosticManagerBase.DesiredCpesList[_deviceCounter].Device;
            _deviceCounter++;
            CollectSiteInformation();
        }

        #endregion

        #region Events Handling

        /// <summary>
        /// Handles every main-device response. A null or failed response is recorded as Timeout,
        /// and BreakAndEnter drops the rest of the main device's queue and moves on to the CPEs.
        /// </summary>
        void MainDeviceSiteConfigDataReceived(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                BreakAndEnter(TIMEOUT);
                return;
            }
            switch (e.Responce.Interrupt)
            {
                #region Site Config Data

                case (BLConsts.eMPBLInterrupts.GetConfigData):
                    _fullSiteData = e.Responce.DataObject as Dictionary<BLConsts.eConfigPages, IModel>;
                    if (_fullSiteData == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    break;
                #endregion Site Config Data

                #region UI LinkQualityDetectionHbs

                // Link-detection data is only type-checked and not kept; the analysis uses the
                // other stored values.
                case (BLConsts.eMPBLInterrupts.GetLinkDetectionHBSData):
                    var linkDetectionHbsData = e.Responce.DataObject as ILinkQualityDetectionHbs;
                    if (linkDetectionHbsData == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    break;
                #endregion UI LinkQualityDetectionHbs

                #region Discovery Table Length

                case (BLConsts.eMPBLInterrupts.GetDiscoveryTableLength):
                    var locationDataObject = e.Responce.DataObject;
                    if (locationDataObject == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    // A non-null length is unboxed as int, and a positive value queues a table
                    // read, so the queue is no longer empty and analysis waits for the table.
                    // Example: a sync BTS supporting link detection and RADIUS queues config, link
                    // detection, RADIUS and length; a length of 5 adds GetTableData, and text is
                    // written only after that fifth response.
                    if ((int)locationDataObject > 0)
                        _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetTableData, MainDeviceSiteConfigDataReceived, 0));
                    break;
                #endregion Discovery Table Length

                #region Discovery

                case (BLConsts.eMPBLInterrupts.GetTableData):
                    _discoveryData = e.Responce.DataObject as ITableDataList<IHssDiscoveryItem>;
                    if (_discoveryData == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    break;
                #endregion Discovery


                #region RADIUSAuthentication Data

                case (BLConsts.eMPBLInterrupts.GetRadiusAuthenticationData):
                    _radiusAutentication = e.Responce.DataObject as RadiusAuthentication;
                    if (_radiusAutentication == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    break;
                #endregion RADIUSAuthentication Data

                // Any other interrupt is treated as wrong data and also logged.
                default:
                    BreakAndEnter(WRONG_DATA);
                    GlobalMethods.Log("ERROR::MainDeviceSiteConfigDataReceived - Incorrect Interrupt received.", false);
                    return;
            }
            // Only the device's last response writes the header and analysis, so this happens
            // once, with all stored pieces.
            if (_siteInformationQueries.Count == 0)
            {
                CreateSiteNameHeader(_currentDevice);
                AnalizeReceivedData(_currentDevice, _fullSiteData, _radiusAutentication);
                if (_discoveryData != null)
                {
                    // _discoveryData is set only by a main-device table response, so the current
                    // device here is the sync main device and is cast to format the table.
                    var sync = (SyncDevice)_currentDevice;
                    sync.AddDiscoveryTableToString(m_mainStringBuilder, _discoveryData);
                }
                
            }
            CollectSiteInformation();
        }

        /// <summary>
        /// Handles each CPE response. Config data arrives first because its request is queued
        /// first, so the pages added below go into the dictionary it supplies.
        /// </summary>
        void CpeSiteConfigDataReceived(AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                BreakAndEnter(TIMEOUT);
                return;
            }
            switch (e.Responce.Interrupt)
            {
                #region Site Config Data

                case (BLConsts.eMPBLInterrupts.GetConfigData):
                    _fullSiteData = e.Responce.DataObject as Dictionary<BLConsts.eConfigPages, IModel>;
                    if (_fullSiteData == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    break;
                #endregion Site Config Data

                #region VLAN Configuration

                case (BLConsts.eMPBLInterrupts.GetVlanConfiguration):
                    var cpeVlanConfiguration = e.Responce.DataObject as IVlanConfig;
                    if (cpeVlanConfiguration == null)
                    {
                        BreakAndEnter(WRONG_DATA);
                        return;
                    }
                    _fullSiteData.Add(BLConsts.eConfigPages.VlanPage, cpeVlanConfiguration);
                    break;
                #endregion VLAN Configuration

                #region QoS Configuration

                case (BLConsts.eMPBLInterrupts.GetQoSConfigData):
                    var cpeQosConfiguration = e.Responce.DataObject as IQosCpeData;
                    if (cpeQosConfiguration == null)
                    {
                        // A bad QoS or auto-realignment page is noted in ErrorString, but the
                        // remaining queued requests still run, unlike bad VLAN data, which ends
                        // the device.
                        ErrorString += _currentDevice.Name + " - Wrong Data; ";
                        CollectSiteInformation();
                        return;
                    }

                    _fullSiteData.Add(BLConsts.eConfigPages.QosPage, cpeQosConfiguration);
                    break;
                #endregion QoS Configuration

                #region AutoRealignment Configuration

                case (BLConsts.eMPBLInterrupts.GetAutoReAlignmentData):
                    var cpeAutoReAlignmentConfiguration = e.Responce.DataObject as IAutomaticRealignmentConfig;
                    if (cpeAutoReAlignmentConfiguration == null)
                    {
                        ErrorString += _currentDevice.Name + " - Wrong Data; ";
                        CollectSiteInformation();
                        return;
                    }
                    _fullSiteData.Add(BLConsts.eConfigPages.AutoRealigmentPage, cpeAutoReAlignmentConfiguration);
                    break;
                #endregion AutoRealignment Configuration

                default:
                    BreakAndEnter(WRONG_DATA);
                    GlobalMethods.Log("ERROR::CpeSiteConfigDataReceived - Incorrect Interrupt received.", false);
                    return;
            }
            if (_siteInformationQueries.Count == 0)
            {
                CreateSiteNameHeader(_currentDevice);
                // CPE analysis is given no RADIUS data.
                AnalizeReceivedData(_currentDevice, _fullSiteData);
            }
            CollectSiteInformation();
        }

        #endregion Events Handling

        #region Help Members

        /// <summary>
        /// A fresh analyzer per device turns the collected pages into text appended to the shared
        /// builder.
        /// </summary>
        void AnalizeReceivedData(IDevice device, Dictionary<BLConsts.eConfigPages, IModel> siteData,
            RadiusAuthentication radiusAutentication = null)
        {
            var getDiagnostic = new DiagnosticDataAnalizer(device);
            m_mainStringBuilder.Append(getDiagnostic.AnalyzeDeviceRecievedData(siteData, radiusAutentication));
        }

        /// <summary>
        /// Writes a blank line, then "Title - Name:" with the title taken from settings, then a
        /// line break.
        /// </summary>
        void CreateSiteNameHeader(IDevice device)
        {
            var deviceTitle = _settings.GetDeviceTitle(device);
            m_mainStringBuilder.Append(Environment.NewLine);
            m_mainStringBuilder.Append(deviceTitle + " - ");
            m_mainStringBuilder.Append(device.Name + ":");
            m_mainStringBuilder.Append(Environment.NewLine);
        }

        /// <summary>
        /// Drives the whole item. Each call does one of three things: it stops (on cancel or when
        /// no devices are left), fires the next queued request, or moves to the next device and
        /// queues its requests. The response handlers and BreakAndEnter return here after every
        /// step.
        /// </summary>
        void CollectSiteInformation()
        {
            // A cancel still writes whatever text has been gathered before reporting.
            if (DiagnosticManagerBase.IsCanceled)
            {
                IsCollectDataFinished = true;
                OperationStatus = WriteDataToFile();
                SendFinishReport(_reportCallback);
                return;
            }
            if (_siteInformationQueries.Count > 0)
            {
                var query = _siteInformationQueries.Dequeue();
                query();
            }
            else
            {
                // Example: with a main device and two CPEs, the count is 3, and the run ends once
                // _deviceCounter reaches 3.
                if (_deviceCounter > DiagnosticManagerBase.DesiredCpesList.Count - 1)
                {
                    IsCollectDataFinished = true;
                    OperationStatus = WriteDataToFile();
                    SendFinishReport(_reportCallback);
                    return;
                }
                _currentDevice = DiagnosticManagerBase.DesiredCpesList[_deviceCounter].Device;
                _deviceCounter++;
                // An unselected CPE is skipped without adding an error.
                if (DiagnosticManagerBase.DesiredCpesList[_deviceCounter - 1].IsSelected == false)
                {
                    BreakAndEnter();
                    return;
                }
                if (!_currentDevice.IsAccessible)
                {
                    BreakAndEnter(UNREACHABLE);
                    return;
                }
                if (_fullSiteData != null)
                    _fullSiteData.Clear();
                FillCpeSiteRequests();
                // Calling again fires the first of the newly queued requests.
                CollectSiteInformation();
            }
        }

        void FillBtsSiteRequests()
        {
            _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetConfigData, MainDeviceSiteConfigDataReceived, 0));
            if (MainDevice is IBts && (MainDevice.Support as ISupportBts).LinkQualityDetectionSupported)
                _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetLinkDetectionHBSData, MainDeviceSiteConfigDataReceived, 0));
            if (MainDevice is IBts && MainDevice.Support.RadiusAuthenticationSupported)
                _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetRadiusAuthenticationData, MainDeviceSiteConfigDataReceived, 0));
        }

        void FillCpeSiteRequests()
        {
            // The current device must be an ICpe; the as cast feeding CpeId would otherwise throw
            // NullReferenceException. The extra pages are requested from the main device with this
            // CPE id.
            var cpeId = (_currentDevice as ICpe).CpeId;
            _siteInformationQueries.Enqueue(() => _currentDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetConfigData, CpeSiteConfigDataReceived, 0));
            if (VlanEnabled)
                _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetVlanConfiguration, CpeSiteConfigDataReceived, cpeId));
            if (QosEnabled)
                _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetQoSConfigData, CpeSiteConfigDataReceived, cpeId));
            if(IsAutoRealignmentEnabled)
                _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetAutoReAlignmentData, CpeSiteConfigDataReceived, GetHsuIndex(cpeId)));
        }


        /// <summary>
        /// Example: CPE id 7 gives 7, except under an IBtsPtp main device, where the index is
        /// always 1.
        /// </summary>
        private int GetHsuIndex(int cpeId)
        {
            if (MainDevice is IBtsPtp) return 1;
            return cpeId;
        }

        void FillSyncSiteRequests()
        {
            _siteInformationQueries.Enqueue(() => MainDevice.GetDataRequest(BLConsts.eMPBLInterrupts.GetDiscoveryTableLength, MainDeviceSiteConfigDataReceived, 0));
        }

        /// <summary>
        /// Clears the current device's pending requests so the device is abandoned, appends a
        /// status if one is given, then goes on with the next device. Example: an empty
        /// ErrorString, device CPE1 and Timeout give " CPE1 - Timeout;".
        /// </summary>
        void BreakAndEnter(string stat = null)
        {
            if (_siteInformationQueries.Count > 0)
                _siteInformationQueries.Clear();
            if (String.IsNullOrEmpty(stat) == false)
                ErrorString = String.Format("{0} {1} - {2};", ErrorString, _currentDevice.Name, stat);
            CollectSiteInformation();
        }

        #endregion Help Members
    }
}
