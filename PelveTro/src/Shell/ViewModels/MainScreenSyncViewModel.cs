/*
 * Main screen for a sync device: it builds its child view models around the data layer's sync
 * device on activation, disposes them on deactivation, and fills in the device-specific hooks of
 * the base screen. SWU is available only while the device is accessible and outside the requested
 * read-only states, while bulk backup is always offered. The direct device list holds just this
 * one device with the current SNMP credentials, and the indirect list is empty. IsGpsFullData is
 * re-announced once, when the settings first report a change to the product flag.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;
using LogoFX.Infra;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using System.Windows;
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using PelveTro.Dialogs.ViewModels;
using PelveTro.MainScreen.ViewModels;

namespace PelveTro.Shell.ViewModels
{
    public class MainScreenSyncViewModel : MainScreenBase, IHaveHelpId, IMainScreenSync
    {
        /// <summary>
        /// Captured when the screen is constructed; every child view model created in OnActivate is
        /// built over this same device instance.
        /// </summary>
        private readonly ISyncDataLayer _syncDataLayer = IoC.Get<IDataAccess>().SyncDataLayer;
        private readonly ISyncDevice _syncDevice = IoC.Get<IDataAccess>().SyncDataLayer.SyncDevice;

        private SyncUnitViewModel _syncUnit;
        private SyncInfoViewModel _syncInfo;
        private HscGridViewModel _hscGridViewModel;
        private UpdatesViewModel _updates;
        private GsuGpsDataViewModel _gpsData;

        public SyncUnitViewModel SyncUnit
        {
            get { return _syncUnit; }
            private set
            {
                _syncUnit = value;
                NotifyOfPropertyChange(() => SyncUnit);
            }
        }

        public SyncInfoViewModel SyncInfo
        {
            get { return _syncInfo; }
            private set
            {
                // Unlike the other setters, this one skips the change notification when the same
                // instance is assigned again.
                if (_syncInfo == value)
                    return;

                _syncInfo = value;
                NotifyOfPropertyChange(() => SyncInfo);
            }
        }

        public UpdatesViewModel Updates
        {
            get { return _updates; }
            private set
            {
                _updates = value;
                NotifyOfPropertyChange(() => Updates);
            }
        }

        public HscGridViewModel HscGridView
        {
            get { return _hscGridViewModel; }
            set
            {
                _hscGridViewModel = value;
                NotifyOfPropertyChange(() => HscGridView);
            }
        }

        public GsuGpsDataViewModel GpsData
        {
            get { return _gpsData; }
            private set
            {
                _gpsData = value;
                NotifyOfPropertyChange(() => GpsData);
            }
        }

        /// <summary>
        /// Recomputed on each get: true for a device implementing IGeoposiotionSyncDevice or when
        /// Settings.IsOsuProduct is set. ProductIdentifiedCallback raises the change once that
        /// setting changes.
        /// </summary>
        public bool IsGpsFullData
        {
            get { return _syncDevice is IGeoposiotionSyncDevice || Settings.IsOsuProduct; }
        }

        public ICommand DiagnosticsCommand
        {
            get { return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new GetDiagnosticsViewModel(), null)); }
        }

        /// <summary>
        /// The child view models and the status bar are created, and the trap catcher initialized,
        /// before base.OnActivate runs. A trap catcher initialization failure is only logged, so
        /// the screen still activates without it.
        /// </summary>
        protected override void OnActivate()
        {
            SyncUnit = new SyncUnitViewModel(_syncDevice);
            SyncInfo = new SyncInfoViewModel(_syncDevice);
            HscGridView = new HscGridViewModel(_syncDevice);
            GpsData = new GsuGpsDataViewModel(_syncDevice);

            // The registration is one-shot, because the callback unregisters itself on the first
            // IsOsuProduct change.
            BindNotifier.NotifyOn(Settings, "IsOsuProduct", ProductIdentifiedCallback);

            Updates = new UpdatesViewModel(_syncDataLayer);
            StatusBarData= new MainScreenStatusBarViewModel(_syncDevice);
            try
            {
                IoC.Get<IDataAccess>().MpTrapCatcherManager.Init();
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog("Failed to init Trap catcher. " + exp.Message, exp.StackTrace);
            }
            base.OnActivate();
        }


        /// <summary>
        /// Unregisters first so it runs at most once per registration, then refreshes bindings on
        /// IsGpsFullData.
        /// </summary>
        private void ProductIdentifiedCallback(object o, object o1)
        {
            BindNotifier.UnNotifyOn(Settings, "IsOsuProduct");
            NotifyOfPropertyChange(() => IsGpsFullData);
        }

        /// <summary>
        /// Children are disposed before base deactivation removes the log-off subscription.
        /// </summary>
        protected override void OnDeactivate(bool close)
        {
            Dispose();

            base.OnDeactivate(close);
        }

        /// <summary>
        /// A zero result after masking means none of the flags in st are set on the device. For
        /// example, with st as SNMP_READ_ONLY and a device state holding only PWD_READ_ONLY, the
        /// AND is 0 and SWU is available; a null device always yields false.
        /// </summary>
        protected override bool IsSwuAvailable(eReadOnlyStates st)
        {
            return (_syncDevice != null) && _syncDevice.IsAccessible && ((_syncDevice.ReadOnlyModeState & st) == 0);
        }

        protected override bool IsBulkBackupAvailable(eReadOnlyStates st)
        {
            return true;
        }

        /// <summary>
        /// Builds one entry for the connected device from the current settings. Serial number and
        /// CPU id fall back to empty and NONE when the device or its product is null, and the
        /// sector id falls back to empty when the device is null. wac is always empty and the entry
        /// uses SnmpMode.BOTH.
        /// </summary>
        protected override List<IpCommunityPair> CollectDevicesDataForSwu()
        {
            string ip = m_settings.IpAddress;
            string sn = _syncDevice != null && _syncDevice.Product != null
                ? _syncDevice.Product.SerialNumber
                : String.Empty;
            string wac = String.Empty;
            GlobalConsts.eCPUId cpuId = _syncDevice != null && _syncDevice.Product != null
                ? _syncDevice.Product.CpuId
                : GlobalConsts.eCPUId.NONE;
            string secId = _syncDevice != null ? _syncDevice.SectorId : String.Empty;

            return new List<IpCommunityPair>
            {
                new IpCommunityPair(
                            ip, m_settings.ReadWriteCommunity,
                            m_settings.SnmpUserName,m_settings.SnmpPassword,
                            m_settings.AuthenticationMode,
                            m_settings.PrivacyMode,sn, wac, cpuId, secId,0,GlobalConsts.SnmpMode.BOTH)
            };
        }

        /// <summary>
        /// Returns an empty list, so when the base class selects the indirect variant the window
        /// receives no devices.
        /// </summary>
        protected override List<IpCommunityPair> CollectDeviceBaseDataForIndirectSwu()
        {
            return new List<IpCommunityPair>();
        }

        protected override void ShowHelp()
        {
        }

        /// <summary>
        /// Releases each child and clears its field, and the null guards let repeated calls skip
        /// what is already gone. The base's events view model is cleared too. The IsOsuProduct
        /// registration is removed in case the callback never fired.
        /// </summary>
        private void Dispose()
        {
            if (_syncInfo != null)
            {
                _syncInfo.Dispose();
                _syncInfo = null;
            }

            if (_syncUnit != null)
            {
                _syncUnit.Dispose();
                _syncUnit = null;
            }

            if (_eventsData != null)
            {
                _eventsData.Dispose();
                _eventsData = null;
            }

            if (_updates != null)
            {
                _updates.Dispose();
                _updates = null;
            }

            if (GpsData != null)
            {
                GpsData.Dispose();
                GpsData = null;
            }

            if (Settings != null) 
                BindNotifier.UnNotifyOn(Settings, "IsOsuProduct");
        }

        /// <summary>
        /// Returns the runtime type's full name, so each subclass gets its own help id.
        /// </summary>
        public string HelpID
        {
            get { return this.GetType().ToString(); }
        }
    }
}
