/*
 * Implements the data layer for a single CPE Direct sector device on top of CDataLayerBase. Init
 * builds a service over the communication adapter and a CpeDirectSector once, starts the service
 * if it is not running, initialises the device and then the base class. Most members delegate to
 * m_cpe, and device lists contain only that one device. A Disconnect transition of the device
 * state machine marks the layer disconnected and then either logs the user off (when RADIUS
 * authentication is active) or adds an internal trap before raising the disconnect event. Monitor
 * rows come from LinkMonitorFileHelper plus any pending user event text. Asynchronous results are
 * posted back to the caller's context or to the UI thread.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

#region EnumDefs
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces.SiteSurveyor;
using WmuxDALIntefaces.AntennaAlignment;
using System.ComponentModel;
using WmuxDALImpl.SiteSurveyor;
using WmuxDALImpl.AntennaAlignment;
#endregion EnumDefs

namespace WmuxDALImpl
{
  
    /// <summary>
    ///  DataLayer for CPE Direct
    /// </summary>
    public sealed class CpeDataLayer : CDataLayerBase, ICpeDataLayer
    {
        /// <summary>
        /// Created only in Init. Several members use it without a null check, so they require Init
        /// to have run.
        /// </summary>
        private CpeDirectSector m_cpe;
        private IChangeBandOperationService _changeBandOperationService;

        public CpeDataLayer()
            : base()
        {
            m_updatesManager = new WebUpdatesCpeDirect();

            _monitorFileHelper = new WmuxDALImpl.Classes.Helpers.LinkMonitorFileHelper();
        }

        // User event data
        string _userEventData;

        /// <summary>
        /// IsConnected is set before anything else. The service and sector are created only on the
        /// first call, so later calls reuse them even if a different adapter is passed, while
        /// m_cpe.Init and base.Init run on every call.
        /// </summary>
        public override void Init(ICommunicationAdapter snmpAdapter)
        {
            IsConnected = true;
            if (m_service == null)
            {
                m_service = new WmuxDALCommon.CBLService(snmpAdapter);
                m_cpe = new CpeDirectSector(m_service);
            }
            if (!m_service.IsRunning)
            {
                m_service.StartWork();
            }
            m_cpe.Init();
            base.Init(snmpAdapter);
        }

        // DiagnosticManager
        public override IDiagnosticManager DiagnosticMngr {
            // Created lazily on first access and disposed in Dispose.
            get =>  m_diagnosticManager ?? (m_diagnosticManager = new CpeDirectDiagnosticManager());
        }

        /// <summary>
        /// Returns null when no device is given.
        /// </summary>
        public override IPerfMonitorManager GetPerfMonitorManager(IDevice device)
        {
            if (device != null)
            {
                return new CpeDirectPerfMonitorManager(device);
            }
            return null;
        }

        //// GetDevicesIpForSWU
        public override List<string> GetDevicesForSWU()
        {
            // Returns at most the local device's IPv4 address, and an empty list before Init or
            // when that address is null.
            var aL = new List<string>();
            if (m_cpe != null)
            {
                if (m_cpe.IpParams.IPAddress != null)
                    aL.Add(m_cpe.IpParams.IPAddress);
            }
            return aL;
        }

        // Get Bands
        public override void GetBands(Action<LogoFX.Async.AsyncResponceEventArgs<System.Collections.Generic.IList<IBand>>> resultCallback)
        {
            // The band service is created lazily here. ChangeBand uses it without creating it, so
            // GetBands must have been called first.
            if (_changeBandOperationService == null) 
                _changeBandOperationService = new Classes.Services.ChangeBandServices.ChangeBandOperationService();

            // The AsyncOperation captures the caller's synchronization context, so resultCallback
            // runs there rather than on the service's callback thread.
            var aSync = AsyncOperationManager.CreateOperation(null);
            _changeBandOperationService.GetDeviceBands(m_cpe, new Action<LogoFX.Async.AsyncResponceEventArgs<IList<IBand>>>((LogoFX.Async.AsyncResponceEventArgs<IList<IBand>> result) =>
            {
                aSync.Post(new SendOrPostCallback((obj) => resultCallback(result)), null);
            }));

        }

        //// Change Band
        public override void ChangeBand(IBand selectedBand, Action<LogoFX.Async.AsyncResponceEventArgs<IChangeBandResponse>> resultCallback)
        {
            var aSync = AsyncOperationManager.CreateOperation(null);
            // On success the device is reset before the caller is told. The response is always a
            // new ChangeBandDataHolder that carries only the error.
            _changeBandOperationService.ChangeDeviceBand(m_cpe, selectedBand, new Action<LogoFX.Async.AsyncResponceEventArgs<bool>>((LogoFX.Async.AsyncResponceEventArgs<bool> result) =>
            {
                if (result.Error == null)
                    ResetDevice(new List<IDevice>() { m_cpe });

                aSync.Post(new SendOrPostCallback((obj) => resultCallback(new LogoFX.Async.AsyncResponceEventArgs<IChangeBandResponse>(new ChangeBandDataHolder()) { Error = result.Error })), null);
            }), true);
        }

        //// Reset All Devices
        public override void ResetAllDevices()
        {
            ResetDevice(new List<IDevice>() { m_cpe });
        }

        public override ILocalDevice LocalDevice => m_cpe;

        //// MatchFreqIdToBandDescription
        public override string MatchFreqIdToBandDescription(int freqBandId, List<IBand> bandData, out string status)
        {
            // Matches on the first four characters of the band's FreqId against the first four
            // digits of the id; for example, 49005000 matches a FreqId starting with "4900". An id
            // shorter than four digits, or a shorter FreqId, makes Substring throw.
            status = string.Empty;
            var freqBandIdStr = freqBandId.ToString();
            var band = bandData.FirstOrDefault(a => a.FreqId.Substring(0, 4).Equals(freqBandIdStr.Substring(0, 4)));

            if (band != null)
            {
                // A match on the current band returns its description. A match on another band
                // returns empty with the change-required status, and no match returns the
                // not-supported status.
                if (band.BandId == m_cpe.CurrentBand.BandId)
                {
                    return band.BandDescription;
                }
                else
                {
                    status = WmuxCommonCS.GlobalResource.FtaChangeBandRequired;
                    return string.Empty;
                }
            }
            else
            {
                status = WmuxCommonCS.GlobalResource.FtaNotSupportedBand;
                return string.Empty;
            }
        }

        // PerformSitesurveyActivation
        public override void PerformSitesurveyActivation(List<string> listofFtaDevices, Action<string> callBack)
        {
            // Only the first serial number in the list is checked, so an empty list throws. The
            // callback receives an empty string on success or the formatted failure text, always
            // on the UI thread.
            if (LocalDevice.Product.SerialNumber.Equals(listofFtaDevices[0])) //Compare device serial number with provided serial number
            {              
                string responceStr = string.Empty;
                // Site survey mode 2 is staged as an attribute first; SetDataRequest then sends it
                // with the SetSiteSurveyMode interrupt.
                LocalDevice.SetAttributeData(WmuxDALIntefaces.MibAttributes.SiteSurveyMode, /*mode: */2, 0);//enable Site Survey in FPGA 
                LocalDevice.SetDataRequest(eMPBLInterrupts.SetSiteSurveyMode, (LogoFX.Async.AsyncResponceEventArgs<WmuxDALIntefaces.IUIResponse> resp) =>
                {
                    if (resp.Error != null) responceStr = string.Format(FAILED_TO_ENABLE_FTA, LocalDevice.Product.SerialNumber);
                    System.Windows.Threading.Dispatch.OnUiThread(() => { callBack(responceStr); });

                });
            }
            else//Return Error Message
            {
                callBack(INVALID_SERIAL_NUMBER);
            }
        }


        /// <summary>
        /// Needs m_cpe to exist; unlike RemoveEvents, it does not check for null.
        /// </summary>
        protected override void AddEvents()
        {
            base.AddEvents();
            m_cpe.StateMachine.TransitionCompleted += new TransitionCompletedEventHandler(CpeStateMachineTransitionCompleted);
            m_cpe.CpeDirectDataUpdated += CpeOnMonitorDataUpdated;
        }

        protected override void RemoveEvents()
        {
            base.RemoveEvents();
            if (m_cpe != null)
            {
                m_cpe.StateMachine.TransitionCompleted -= new TransitionCompletedEventHandler(CpeStateMachineTransitionCompleted);
                m_cpe.CpeDirectDataUpdated -= CpeOnMonitorDataUpdated;
            }
        }

        void CpeOnMonitorDataUpdated()
        {
            this.RaiseMonitorUpdatedEvent();
        }

        protected override ILocalDeviceMonitorData GenerateCpeDirectMonitorData()
        {
            // Builds a fresh snapshot on every call from the sector's current state; CurrentRatio
            // is always 0 here.
            LocalDeviceMonitorData monitorData = new LocalDeviceMonitorData
            {
                IsBtsLocal      = false,
                SectorId        = m_cpe.SectorId,
                LinkState       = m_cpe.Status,
                Frequency       = m_cpe.ChannelManager.Frequency.ToString(),
                ChannelBw       = m_cpe.ChannelManager.ChannelBW.ToString(),
                CurrentRatio    = 0,
                BandDescription = m_cpe.BandDescription,
            };
            monitorData.LocalData.Location  = m_cpe.Location;
            monitorData.RemoteData.Location = m_cpe.LocationRemote;
            // GPS fields are filled only when the device provides geo information.
            if (LocalDevice.GeoInformation != null)
            {
                monitorData.GpsState    = LocalDevice.GeoInformation.GpsState;
                monitorData.Latitude    = LocalDevice.GeoInformation.DeviceLatitude;
                monitorData.Longitude   = LocalDevice.GeoInformation.DeviceLongitude;
                monitorData.Altitude    = LocalDevice.GeoInformation.DeviceAltitude;
            }

            // Throughput, RSS and rates are copied only while the link is up; otherwise both local
            // and remote data are cleared.
            if (monitorData.LinkState == BLConsts.eBtsStates.LinkUp)
            { 
                monitorData.UpdateThroughput(m_cpe.Throughput);
                monitorData.UpdateRss(m_cpe.RssData);
                monitorData.UpdateTxRx(m_cpe.TxRxRate as ITxRxRateExtended, m_cpe.TxRxRateRemote as ITxRxRateExtended);
            } 
            else
            {
                monitorData.LocalData.Clear();
                monitorData.RemoteData.Clear();
            }
            return monitorData;
        }


        /// <summary>
        /// Only the Disconnect event is acted on; every other transition is ignored.
        /// </summary>
        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            var state = (WmuxDALIntefaces.CpeDirectEventID)e.EventID;
            var isDisconnected = state == WmuxDALIntefaces.CpeDirectEventID.Disconnect;
            if (isDisconnected)
            {
                this.IsConnected = false;

                try
                {
                    // When RADIUS authentication is active, the log-off is queued to the UI thread
                    // without waiting. Otherwise an unreachable-device event is added to the trap
                    // list. Any exception here is logged, and the disconnect event is still raised
                    // afterwards.
                    if (IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive)
                    {
                        // logoff from software if AAA is On
                        System.Windows.Threading.Dispatch.BeginOnUiThread(() => { IoC.Get<IServiceLocator>().ServiceFactory<WmuxDALIntefaces.Services.IAppAdministrationService>().LogOff(null); });
                    }
                    else
                    {
                        IoC.Get<IDataAccess>().MpTrapCatcherManager.AddInternalTrapToList(WmuxDeviceUnreachable, eTrapType.Info);
                    }
                }
                catch (Exception ex)
                {
                    WmuxCommonCS.GlobalMethods.Log(ex.Message, false);
                }

                InvokeOnDisconnected(new EventArgs());
            }
        }

        //// GetMonitorFileHeader
        protected override string GetMonitorFileHeader(string delimiter = "\t")
        {
            return _monitorFileHelper.GetHeaderRow(delimiter);
        }

        //// GetMonitorRow
        protected override string GetMonitorRow(bool fromDiagnostic, string delimiter = "\t")
        {
            // Pending user event text is appended on a new line with its commas turned into the
            // delimiter. It is then cleared, so it appears in only one row.
            var builder = new StringBuilder();

            // Populate with data
            _monitorFileHelper.GetDataRow(m_cpe, builder, delimiter);
            if (fromDiagnostic)
                builder.Append(Environment.NewLine);

            // Append user data
            if (!String.IsNullOrEmpty(_userEventData))
            {
                builder.Append(Environment.NewLine).Append(_userEventData.Replace(",", delimiter));
                _userEventData = String.Empty;
            }

            return builder.ToString();
        }

        public void AddUserEventToOutput(string data)
        {
            _userEventData = data;
        }

        /// <summary>
        /// Pairs each header column with the value at the same position, using an empty string
        /// where the data row is shorter. This also consumes any pending user event text. Repeated
        /// header names would make Dictionary.Add throw.
        /// </summary>
        public Dictionary<string, string> OutputMonitorSample()
        {
            var header = GetMonitorFileHeader(",");
            var data = GetMonitorRow(false, ",");
            
            var headerArr = header.Split(',');
            var dataArr = data.Split(',');

            var result = new Dictionary<string, string>();

            for (int i = 0; i < headerArr.Length; i++)
            {
                result.Add(headerArr[i], i < dataArr.Length ? dataArr[i] : String.Empty);
            }

            return result;
        }

        //// GetUpdatesData
        protected override void GetUpdatesData(LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            m_cpe.GetDataRequest(eMPBLInterrupts.GetUpdateFileData, callback);
        }

        //// GetDevices
        protected override List<IDevice> GetDevices()
        {
            // Always a one-element list holding the CPE device.
            return new List<IDevice>() { this.CpeDirect };
        }

        //// CodeDirect Element getter
        public ICpeDirectSector CpeDirect { get { return m_cpe; } }

        //// OnDispose
        public override void Dispose()
        {
            // Events are removed before the device logs off, then the diagnostic manager is
            // disposed and the base class cleans up last.
            RemoveEvents();
            
            if (m_cpe != null)
            {
                m_cpe.LogOff();
            }

            if (m_diagnosticManager != null)
            {
                m_diagnosticManager.Dispose();
                m_diagnosticManager = null;
            }

            base.Dispose();
        }

        /// <summary>
        /// Internal SiteSurveyor element
        /// </summary>
        public override ISiteSurveyor SiteSurveyor { get => _siteSurveyor ?? (_siteSurveyor = new SiteSurveyorElement() { LocalDevice = m_cpe, HsuDevice = m_cpe }); }


        /// <summary>
        /// Change server address to new loalhost address to activate correct client-server pair
        /// </summary>
        /// <param name="newIpAddress"></param>
        public override void ChangeTarget(string newIpAddress)
        {
            // Forwards the new address to the sector, which switches its target to it.
            m_cpe.ChangeTarget(newIpAddress);
        }

        /// <summary>
        /// AntennaAlignment Element
        /// </summary>
        public override IAntennaAlignmentElement AntAlignmnetElement { get => _alignmnetElement ?? (_alignmnetElement = new AntennaAlignmentElement(m_cpe)); }

        /// <summary>
        /// Geter of location of device caller
        /// </summary>
        /// <param name="ipAddress"></param>
        /// <param name="ipv6Address"></param>
        /// <returns></returns>
        public override string GetTrapLocation(string ipAddress, string ipv6Address)
        {
            // The local address is checked first and a remote match replaces it. If the local IPv4
            // address is null, the result is empty even when a remote address would match; for
            // example, a trap from the remote IPv4 address returns LocationRemote.
            var location = string.Empty;

            if (m_cpe == null || m_cpe.IpParams == null || m_cpe.IpParams.IPAddress == null) return location;

            if ((!string.IsNullOrEmpty(m_cpe.IpParams.IPAddress) && m_cpe.IpParams.IPAddress.Equals(ipAddress)) ||
                (!string.IsNullOrEmpty(m_cpe.IpParams.IPv6Address) && m_cpe.IpParams.IPv6Address.Equals(ipv6Address))) location = m_cpe.Location;

            if (m_cpe.IpParamsRemote == null) return location;

            if ((!string.IsNullOrEmpty(m_cpe.IpParamsRemote.IPAddress) && m_cpe.IpParamsRemote.IPAddress.Equals(ipAddress)) ||
                (!string.IsNullOrEmpty(m_cpe.IpParamsRemote.IPv6Address) && m_cpe.IpParamsRemote.IPv6Address.Equals(ipv6Address))) location = m_cpe.LocationRemote;

            return location;

        }

        //// SetRemoteRequest
        public override void SetRemoteRequest(string serviceCommandStr, string toString, LogoFX.Async.ResultCallback<IUIResponse> callback)
        {
            // The attribute is staged before the request is sent with the P2P remote-write
            // community.
            this.m_cpe.SetAttributeData(serviceCommandStr, toString);
            this.m_cpe.SetDataRequest(eMPBLInterrupts.SetRemoteDeviceRequest, callback, eCommunityType.P2pRemoteWrite);
        }

        //// IsAutoReAlignmentSupported
        public override bool IsAutoReAlignmentSupported(IDevice device)
        {
            // The device argument is ignored; the answer always comes from the local device.
            return LocalDevice.Support.AutoReAlignmentSupported;
        }
    }
}
