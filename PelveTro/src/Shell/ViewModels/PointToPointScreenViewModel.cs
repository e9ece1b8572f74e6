/*
 * Main screen for a point-to-point link. The constructor caches the four device objects (local,
 * remote, base station, CPE) from the data layer. Each activation rebuilds the child view models
 * and tries to start the trap catcher. Commands for service configuration, diagnostics,
 * performance, band change, spectrum, throughput and beam alignment each combine a predicate with
 * a dialog action. The predicates check device accessibility, read-only flags and CPE link state.
 * The actions open modal dialogs through the window manager. Overrides give MainScreenBase the
 * software-upgrade targets: the local address always, and the remote one when the local device is
 * operational.
 */
using System;
using System.Windows;
using System.Windows.Input;
using WmuxCommonCS;
using BrireNor.WinForm;
using PelveTro.Dialogs.ViewModels;
using BraveRo.Dialogs;
using PelveTro.Dialogs.ViewModels.PointToPoint;
using WmuxDALIntefaces;
using WmuxDALCommon;
using WmuxBusinessLogic;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxDALImpl;
using PelveTro.MainScreen.ViewModels;
using BraveRo.Dialogs.ViewModels;
using static WmuxCommonCS.BLConsts;

namespace PelveTro.Shell.ViewModels
{
    public class PointToPointScreenViewModel : MainScreenBase, IPointToPointScreenView, IHaveHelpId
    {
        #region Ctor

        public PointToPointScreenViewModel()
        {
            // The device references are read once here. Commands, GpsData and the upgrade lists
            // all use these cached objects, while OnActivate asks the data layer again for the
            // other child view models.
            LocalDevice = IoC.Get<IDataAccess>().PtpDataLayer.LocalDevice;
            RemoteDevice = IoC.Get<IDataAccess>().PtpDataLayer.RemoteDevice;
            Bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            Cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
        }

        #endregion
        #region Devices

        public IBts Bts { get; private set; }
        public ICpe Cpe { get; private set; }
        public ILocalDevice LocalDevice { get; private set; }
        public IRemoteDevice RemoteDevice { get; private set; }

        #endregion

        protected override void OnActivate()
        {
            IPtpDataLayer ptp2KDataLayer = IoC.Get<IDataAccess>().PtpDataLayer;
            // Child view models are rebuilt on every activation. LinkInfo and GpsData raise change
            // notifications when set; Updates and PointToPointCentre do not.
            LinkInfo = new LinkInfoPtPViewModel(ptp2KDataLayer.LocalDevice);
            Updates = new UpdatesViewModel(ptp2KDataLayer);
            StatusBarData = new MainScreenStatusBarViewModel(ptp2KDataLayer.LocalDevice);
            PointToPointCentre = new PointToPointCentreViewModel(ptp2KDataLayer);
            GpsData = new GpsDataViewModel(LocalDevice);
            try
            {
                // A failure is only logged, so activation still reaches base.OnActivate.
                IoC.Get<IDataAccess>().MpTrapCatcherManager.Init();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog("Failed to init Trap catcher. " + ex.Message, ex.StackTrace);
            }

            base.OnActivate();
        }

        private LinkInfoPtPViewModel _linkInfo;

        public LinkInfoPtPViewModel LinkInfo
        {
            get { return _linkInfo; }
            private set
            {
                _linkInfo = value;
                NotifyOfPropertyChange(() => LinkInfo);
            }
        }

        public UpdatesViewModel Updates { get; private set; }

        public PointToPointCentreViewModel PointToPointCentre { get; private set; }

        private GpsDataViewModel _gpsData;
        public GpsDataViewModel GpsData
        {
            get { return _gpsData; }
            private set
            {
                _gpsData = value;
                NotifyOfPropertyChange(() => GpsData);
            }
        }

        #region New 9X

        #region Service Config

        public ICommand OpenServiceConfigCommand
        {
            get
            {
                // A new command object is built on every read of this property. The same holds for
                // the other command properties.
                Func<bool> execute = () => Bts.IsAccessible;
                Action action = () => IoC.Get<IWindowManager>().ShowDialog(
                    new PtpServiceConfigurationViewModel(Bts));

                ActionCommand ac = ActionCommand.When(execute)
                    .Do(action);

                return ac;
            }
        }

        #endregion

        #region Diagnostics Request

        public ICommand DiagnosticsCommand
        {
            get
            {
                return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new GetDiagnosticsViewModel()));
            }
        }

        #endregion

        #region Performance Monitor

        public ICommand PerformanceMonitorCommand
        {
            get
            {
                Func<bool> execute = () => LocalDevice.IsAccessible;

                return ActionCommand.When(execute).Do(OpenPerformanceMonitorWindow);

            }
        }

        #endregion
        #region Change Band

        public ICommand ChangeBandCommand
        {
            get
            {
                // All ^ Nms is every read-only flag except Nms. A device whose only read-only flag
                // is Nms gives (Nms & mask) == 0 and still passes; any other flag disables the
                // command.
                Func<bool> execute = () => LocalDevice.IsAccessible && (LocalDevice.ReadOnlyModeState & (eReadOnlyStates.All ^ eReadOnlyStates.Nms)) == 0;

                return ActionCommand.When(execute).Do(OpenChangeBandDialog);
            }
        }

        #endregion

        #region Spectrum View

        public ICommand SpectrumViewCommand
        {
            get { return ActionCommand.When(() => LocalDevice.IsAccessible).Do(OpenSpectrumWindow); }
        }

        #endregion

        #region Estimate Throughput

        public ICommand EstimateThroughputCommand
        {
            get
            {
                // Needs an accessible Bts, a CPE link that is Operational, Inhibited or
                // OperationalLimited, and no non-Nms read-only flag on either Bts or LocalDevice.
                // CPE accessibility itself is not checked.
                Func<bool> execute = () =>
                                     Bts.IsAccessible && (Cpe.LinkState == eCpeStates.Operational || Cpe.LinkState == eCpeStates.Inhibited || Cpe.LinkState == eCpeStates.OperationalLimited)
                                     && (Bts.ReadOnlyModeState & (eReadOnlyStates.All ^ eReadOnlyStates.Nms)) == 0
                                     && (LocalDevice.ReadOnlyModeState & (eReadOnlyStates.All ^ eReadOnlyStates.Nms)) == 0;

                return ActionCommand.When(execute).Do(InvokeEstimateTput);
            }
        }

        #endregion

        #region Align Antenna Beams

        public ICommand AlignAntennaBeamsCommand
        {
            get
            {
                // The same non-Nms mask is passed, so only an Nms read-only state on the CPE is
                // tolerated.
                Func<bool> execute = () => IsAlignAntennaBeamsAvailable((eReadOnlyStates.All ^ eReadOnlyStates.Nms));

                return ActionCommand.When(execute).Do(ShowAlignAntennaBeams);
            }
        }
        #endregion
        #endregion

        #region Implementation
        private void OpenSpectrumWindow()
        {
            // Without spectrum support the user gets a "feature not supported" message box instead
            // of the window.
            if (LocalDevice.Support.SpectrumSupported)
            {
                IoC.Get<IWindowManager>().ShowDialog(IoC.Get<ISpectrumStandAloneProvider>().GetSpectrumViewWindow(default(WindowKey)));
            }
            else
            {
                BraveRo.Dialogs.ViewModels.MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported,
                    m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None, false);
            }
        }

        private void OpenChangeBandDialog()
        {
            // The remote device is used only when it is a Bts and reachable; otherwise the band
            // dialog works on the local device.
            if (RemoteDevice is IBts && RemoteDevice.IsAccessible)
            {
                IoC.Get<IWindowManager>().ShowDialog(new ChangeBandViewModel(RemoteDevice));
            }
            else
            {
                IoC.Get<IWindowManager>().ShowDialog(new ChangeBandViewModel(LocalDevice));
            }
        }
        private void OpenPerformanceMonitorWindow()
        {
            // The CPE is monitored when reachable, else the local device. The uplink panel follows
            // CPE accessibility and the downlink panel follows Bts accessibility.
            IDevice deviceToMonitor = (Cpe.IsAccessible) ? Cpe : LocalDevice;

            IoC.Get<IWindowManager>().ShowDialog(new PerformanceViewModel(deviceToMonitor)
            {
                UpLinkVisible = Cpe.IsAccessible,
                DownLinkVisible = Bts.IsAccessible
            });
        }

        private void InvokeEstimateTput()
        {
            // Gen4 base stations get a speed test that needs both ends. Otherwise an estimate
            // dialog runs with the Bts alone.
            if (Bts.Support.Gen4Supported)
            {
                IoC.Get<IWindowManager>().ShowDialog(new SpeedTestViewModel(Bts, Cpe));
            }
            else
            {
                IoC.Get<IWindowManager>().ShowDialog(new EstimateTputViewModel(Bts));
            }
        }
        #endregion


        public string HelpID
        {
            // GetType is virtual, so this gives the runtime type's full name, e.g.
            // PelveTro.Shell.ViewModels.PointToPointScreenViewModel.
            get { return base.GetType().ToString(); }
        }

        protected override System.Collections.Generic.List<BLConsts.IpCommunityPair> CollectDevicesDataForSwu()
        {
            // The first entry is always the configured local IP. Each device field falls back to
            // an empty string or 0 when the object it comes from is null.
            string ip = m_settings.IpAddress;
            string locSn = LocalDevice != null && LocalDevice.Product != null ? LocalDevice.Product.SerialNumber : string.Empty;
            string locBand = Bts != null && Bts.CurrentBand != null ? Bts.CurrentBand.FreqId : string.Empty;
            GlobalConsts.eCPUId locCpuId = LocalDevice != null && LocalDevice.Product != null ? LocalDevice.Product.CpuId : 0;
            // The sector comes from the local device unless it is empty. For example, if
            // LocalDevice.SectorId is "" and Bts.SectorId is "S1", then "S1" is used.
            string locSectorId = LocalDevice != null && !string.IsNullOrEmpty(LocalDevice.SectorId) ? LocalDevice.SectorId : Bts != null ? Bts.SectorId : string.Empty;
            // Bandwidth comes from the local channel manager, else the Bts one, else 0.
            int locBw = LocalDevice != null && LocalDevice.ChannelManager != null
                ? LocalDevice.ChannelManager.ChannelBW
                : Bts != null && Bts.ChannelManager != null ? Bts.ChannelManager.ChannelBW : 0;
            var listOfCommunityPair = new System.Collections.Generic.List<BLConsts.IpCommunityPair>
            {
                new BLConsts.IpCommunityPair(ip, m_settings.ReadWriteCommunity,
                    m_settings.SnmpUserName, m_settings.SnmpPassword, m_settings.AuthenticationMode,
                    m_settings.PrivacyMode,locSn,locBand,
                    locCpuId, locSectorId,locBw)
            };
            // The remote address stays IPv4 unless the remote runs the IPv6 stack and has a
            // non-empty IPv6 address.
            string remIp = RemoteDevice != null ? RemoteDevice.IpParams.IPAddress : string.Empty;

            if (RemoteDevice != null && RemoteDevice.IpParams.IPStack == GlobalConsts.IpStack.IpV6 &&
                !string.IsNullOrEmpty(RemoteDevice.IpParams.IPv6Address))
            {
                remIp = RemoteDevice.IpParams.IPv6Address;
            }

            string remSn = RemoteDevice != null && RemoteDevice.Product != null ? RemoteDevice.Product.SerialNumber : string.Empty;
            GlobalConsts.eCPUId remCpuId = RemoteDevice != null && RemoteDevice.Product != null ? RemoteDevice.Product.CpuId : 0;
            // The remote entry is added only while the local device is Operational. It carries the
            // remote IP, serial and CPU id, but reuses the local band, sector and bandwidth.
            if (LocalDevice.Status == eBtsStates.Operational)
            {
                listOfCommunityPair.Add(new BLConsts.IpCommunityPair(remIp, m_settings.ReadWriteCommunity,
                    m_settings.SnmpUserName, m_settings.SnmpPassword, m_settings.AuthenticationMode,
                    m_settings.PrivacyMode,remSn,
                    locBand, remCpuId, locSectorId,locBw));
            }
            return listOfCommunityPair;
        }

        protected override System.Collections.Generic.List<BLConsts.IpCommunityPair> CollectDeviceBaseDataForIndirectSwu()
        {
            // Indirect upgrade needs only the local address and the SNMP credentials, without any
            // device details.
            string ip = m_settings.IpAddress;

            var listOfCommunityPair = new System.Collections.Generic.List<BLConsts.IpCommunityPair>
            {
                new BLConsts.IpCommunityPair(ip, m_settings.ReadWriteCommunity,
                    m_settings.SnmpUserName, m_settings.SnmpPassword, m_settings.AuthenticationMode,
                    m_settings.PrivacyMode)
            };

            return listOfCommunityPair;
        }

        protected override void ShowHelp()
        {
        }

        protected override bool IsSwuAvailable(eReadOnlyStates st)
        {
            // Upgrade is allowed when the local device is reachable and has none of the flags in
            // st set.
            return LocalDevice.IsAccessible && (LocalDevice.ReadOnlyModeState & st) == 0;
        }

        protected override bool IsBulkBackupAvailable(eReadOnlyStates readOnlyMode)
        {
            // Bulk backup is offered whatever the read-only mode.
            return true;
        }

        #region SetOperation

        internal void SetOperation(ResultCallback<IUIResponse> callback, BLConsts.CpeOperationCmd cpeOperationCmd)
        {
            // The command string is written as a Bts attribute first, then the ClCpeServices
            // request is issued. The callback receives the device's response.
            Bts.SetAttributeData(MibAttributes.ServiceCommandStr, cpeOperationCmd.ToString());
            Bts.SetDataRequest(BLConsts.eMPBLInterrupts.ClCpeServices, callback);
        }

        #endregion

        public bool AlignmentSupported
        {
            // True only when the Bts supports BSA mode and its global data reports BSA online.
            get { return Bts.Support.BsaModeSupported && Bts.GlobalData.BsaOperationMode == BsaOperationModes.BSA_ONLINE; }
        }

        #region Show Align Antenna Beams

        private bool IsAlignAntennaBeamsAvailable(eReadOnlyStates state)
        {
            // The null and accessibility checks come first, so the later lines can dereference Bts
            // and Cpe.
            if (Bts == null || !Bts.IsAccessible || Cpe == null || !Cpe.IsAccessible)
            {
                return false;
            }

            // The cast throws if the CPE support object does not implement ISupportCpe.
            if (!((ISupportCpe)Cpe.Support).AlignAntennaBeamsSupported)
            {
                return false;
            }

            if ((Cpe.ReadOnlyModeState & state) != 0)
            {
                return false;
            }

            if (!AlignmentSupported)
            {
                return false;
            }

            // With auto re-alignment, alignment is allowed in Installation, Operational or
            // Inhibited. Without it, only in Installation.
            return Cpe.Support.AutoReAlignmentSupported
                ? Cpe.LinkState == eCpeStates.Installation || Cpe.LinkState == eCpeStates.Operational
                  || Cpe.LinkState == eCpeStates.Inhibited
                : Cpe.LinkState == eCpeStates.Installation;

        }

        private void ShowAlignAntennaBeams()
        {
            IoC.Get<IWindowManager>().ShowDialog(new AlignAntennaBeamsViewModel(Cpe));
        }
        #endregion

    }
}
