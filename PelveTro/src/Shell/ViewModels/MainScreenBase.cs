/*
 * Provides the shared main-screen logic for the shell: menu commands for preferences, help, about,
 * update checks, the link budget calculator, the SWU window and bulk backup, plus the log-off
 * sequence. Derived screens supply the device-specific parts through the abstract members. The
 * availability checks gate the SWU and bulk backup commands, and the two Collect methods build the
 * device list handed to whichever of those windows is opened. On activation the screen subscribes
 * to the administration service's LogOffRequest event and copies a default input file; on
 * deactivation it unsubscribes, so external log-off requests are handled only while the screen is
 * active.
 */
using System;
using System.Collections.Generic;
using System.Windows.Input;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using System.Windows;
using System.Diagnostics;
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using PelveTro.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels;
using PelveTro.MainScreen.ViewModels;
using System.IO;

namespace PelveTro.Shell.ViewModels
{
    public abstract class MainScreenBase : Screen
    {
        /// <summary>
        /// Bitwise union of the listed read-only flags, so a device's read-only state can be tested
        /// against all of them with a single AND.
        /// </summary>
        protected const eReadOnlyStates ALL_READ_ONLY_STATES = eReadOnlyStates.UNKNOWN | eReadOnlyStates.SNMP_READ_ONLY | eReadOnlyStates.PWD_READ_ONLY | eReadOnlyStates.WRONG_KEY | eReadOnlyStates.STM_PROTECTION;
        private MainScreenStatusBarViewModel _statusBar;
        protected readonly IRuntimeSettings m_settings;
        protected bool m_isAlignmentAllowedWhenRegistered;

        public MainScreenStatusBarViewModel StatusBarData
        {
            get
            {
                return _statusBar;
            }
            protected set
            {
                _statusBar = value;
                NotifyOfPropertyChange(() => StatusBarData);
            }
        }

        public IRuntimeSettings Settings { get { return m_settings; } }
        /// <summary>
        /// Created in the constructor over the trap catcher's event logs and disposed during
        /// log-off; subclasses may dispose and clear it, so it can be null afterwards.
        /// </summary>
        protected ObjectsListViewModel _eventsData;
        public ObjectsListViewModel EventsData
        {
            get { return _eventsData; }
        }

        /// <summary>
        /// Supply the device list passed to the SWU or bulk backup window's provider; OpenSwuWindow
        /// and OpenBulkBackupWindow choose between the direct and the indirect variant from
        /// ISwuSettings flags.
        /// </summary>
        protected abstract List<IpCommunityPair> CollectDevicesDataForSwu();
        protected abstract List<IpCommunityPair> CollectDeviceBaseDataForIndirectSwu();

        /// <summary>
        /// Evaluated on every get with no caching, and IsSiteSurveyorDisabled is simply its
        /// inverse.
        /// </summary>
        public bool IsSiteSurveyorEnabled
        {
            get
            {
                return GlobalMethods.IsSurveyModeEnabledViaReg();
            }
        }

        public bool IsSiteSurveyorDisabled
        {
            get
            {
                return !IsSiteSurveyorEnabled;
            }
        }

        /// <summary>
        /// A new command is built on every get, and it can execute only while the subclass's
        /// IsSwuAvailable accepts eReadOnlyStates.OK.
        /// </summary>
        public ICommand OpenSwUpgradeCommand
        {
            get 
            {
                return ActionCommand.When(() => IsSwuAvailable(eReadOnlyStates.OK)).Do(OpenSwuWindow);
            }
        }

        public ICommand OpenPreferencesCommand
        {
            get
            {
                return ActionCommand.Do(
                    () =>
                    {
                        IoC.Get<IWindowManager>().ShowDialog(new PreferencesScreenViewModel(), null);
                    });

            }
        }

        /// <summary>
        /// A user-initiated log-off asks for confirmation first, while the LogOffRequest path in
        /// OnInvokeLogOff skips the question.
        /// </summary>
        public ICommand LogOffCommand
        {
            get { return ActionCommand.Do(() => InvokeLogOff(true)); }
        }

        public ICommand HelpCommand
        {
            get { return ActionCommand.Do(ShowHelp); }
        }

        public ICommand AboutCommand
        {
            get { return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new AboutViewModel(), null)); }
        }

        public ICommand LinkBudgetCalcCommand
        {
            get { return ActionCommand.Do(OpenCalculator); }
        }

        public ICommand BulkBackupCommand
        {
            get { return ActionCommand.When(() => IsBulkBackupAvailable(eReadOnlyStates.OK)).Do(OpenBulkBackupWindow); }
        }

        public ICommand CheckForUpdatesCommand
        {
            get { return ActionCommand.Do(() => IoC.Get<IWindowManager>().ShowDialog(new CheckUpdatesViewModel(), null));}
        }

        /// <summary>
        /// Rebuilt on each get, so the Check for Updates entry follows the current
        /// CheckUpdatesSupported value; the order is calculator, then the optional update check,
        /// then About.
        /// </summary>
        public IList<CommandViewModel> HelpCommands
        {
            get
            {
                var commands = new List<CommandViewModel>
                {
                    new CommandViewModel(LinkBudgetCalcCommand, "Link Budget Calculator...", new LinkBudgetCalcIcon()),
                };

                if (m_settings.CheckUpdatesSupported)
                {
                    commands.Add(new CommandViewModel(CheckForUpdatesCommand, "Check for Updates", new CheckUpdatesIcon()));
                }
                commands.Add(new CommandViewModel(AboutCommand, "About", new AboutIcon()));

                return commands;
            }
        }

        public IList<CommandViewModel> SwuInternalCommands
        {
            get
            {
                return new List<CommandViewModel>
                {
                    new CommandViewModel(BulkBackupCommand, "Bulk Backup", new BackupIcon())
                };
            }
        }

        /// <summary>
        /// Wraps a command for menu binding together with a caption and an icon; a null caption
        /// falls back to the base DisplayName.
        /// </summary>
        public class CommandViewModel : ObjectViewModel<ICommand>
        {
            private readonly string _name;
            private readonly object _icon;

            public CommandViewModel(ICommand command, string name, object icon)
                : base(command)
            {
                _name = name;
                _icon = icon;
            }

            public override string DisplayName
            {
                get
                {
                    return _name ?? base.DisplayName;
                }
            }

            public object Icon
            {
                get { return _icon; }
            }
        }

        /// <summary>
        /// Shared services are resolved once here, and m_settings is never reassigned afterwards.
        /// The events view model is built over the trap catcher's event logs even though the sync
        /// subclass calls MpTrapCatcherManager.Init only later, in OnActivate.
        /// </summary>
        protected MainScreenBase()
        {
            m_settings = IoC.Get<IRuntimeSettings>();
            _eventsData = new EventDataViewModel(IoC.Get<IDataAccess>().MpTrapCatcherManager.EventLogs);
        }

        /// <summary>
        /// Handler for the administration service's LogOffRequest, and a non-null sender must be a
        /// Screen because it is cast directly. It closes that screen, sets LoginSnmpVersion to the
        /// current SnmpWorkingMode and marks the SNMP parameter section visible and expanded. It
        /// then logs off without the confirmation question.
        /// </summary>
        private void OnInvokeLogOff(object sender)
        {
            if (sender != null)
            {
                ((Screen)sender).TryClose();
            }

            m_settings.LoginSnmpVersion = m_settings.SnmpWorkingMode;
            m_settings.IsChangeSnmpParametersVisible = true;
            m_settings.IsExpanded = true;
            InvokeLogOff(false);
        }

        /// <summary>
        /// Opens the HTML calculator from the DATA folder under the application base directory with
        /// the shell's default handler. A missing file shows a message that includes the full path,
        /// while any exception is logged and reported without the path.
        /// </summary>
        private void OpenCalculator()
        {
            string filePath = string.Empty;
            try
            {
                filePath = AppDomain.CurrentDomain.BaseDirectory + @"DATA\Link Budget Calculator.htm";
                if (System.IO.File.Exists(filePath))
                {
                    Process.Start(filePath);
                }
                else
                {
                    MessageBoxViewModel.Show(string.Format("{0}{1}{2}", GlobalResource.frmMDIMsg_CannotOpenFile,
                     Environment.NewLine, filePath), m_settings.ManagerName,
                     MessageBoxButton.OK, MessageBoxImage.Asterisk);
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                MessageBoxViewModel.Show(GlobalResource.frmMDIMsg_CannotOpenFile,
                     m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.Stop);
            }
        }

        /// <summary>
        /// Seeds SpectrumScanInputFolderPath with the bundled DATA\input.json only when the source
        /// exists and the target has no input.json yet, so an existing file there is never
        /// overwritten. Errors, such as a missing target folder, are logged and otherwise ignored.
        /// </summary>
        private void CopyInputFile()
        {
            string filePath = String.Empty;
            try
            {
                filePath = AppDomain.CurrentDomain.BaseDirectory + @"DATA\input.json";
                if (File.Exists(filePath) && !File.Exists(Path.Combine(Settings.SpectrumScanInputFolderPath, "input.json")))
                {
                    File.Copy(filePath, Path.Combine(Settings.SpectrumScanInputFolderPath, "input.json"));
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }


        /// <summary>
        /// The steps run in a fixed order. An open SWU window blocks log-off unless RADIUS
        /// authentication is active; then comes the optional question, then all factory windows
        /// close and the parent disconnects. After that the events view model is disposed, the data
        /// layer logs out, and finally the parent shows the login view. Parent must implement the
        /// interface it is cast to.
        /// </summary>
        private void InvokeLogOff(bool withLogOffQuestionWpf)
        {
            if (IoC.Get<IWindowFactory>().IsWindowOpened<ISwuMainWindow>(null, "SWU") &&
                !IoC.Get<IRuntimeSettings>().IsRadiusAuthenticationActive)
            {
                MessageBoxViewModel.Show(GlobalResource.frmMDIMsg_CloseSWUwindow, m_settings.ManagerName,
                    MessageBoxButton.OK, MessageBoxImage.Asterisk);
                return;
            }

            if (withLogOffQuestionWpf && !LogOffQuestionWpf())
            {
                return;
            }

            if (IoC.Get<IWindowFactory>().WindowCounter > 0)
                IoC.Get<IWindowFactory>().CloseAllWindows();

            ((IPelveTroViewModel)Parent).Disconnect();
            if (_eventsData != null)
            {
                _eventsData.Dispose();

            }
            IoC.Get<IDataAccess>().Logout();
            ((IPelveTroViewModel)Parent).ActivateLogin(false);
        }

        /// <summary>
        /// Appends the WiFi warning when the accessible local device's WiFi power mode is ACTIVE or
        /// ACTIVE_SCAN, or is AUTOMATIC with the access point CONNECTED. For example, AUTOMATIC
        /// with a disconnected access point shows only the plain question. Returns true only for
        /// Yes.
        /// </summary>
        private bool LogOffQuestionWpf()
        {
            string questionString = GlobalResource.frmMDIMsg_WantLogOff;
            ILocalDevice localDevice = IoC.Get<IDataAccess>().DataLayer.LocalDevice;

            if (localDevice != null && localDevice.IsAccessible)
            {
                if (localDevice.Ethernet.WiFiPowerMode == WiFiPowerModes.ACTIVE
                    || (localDevice.Ethernet.WiFiPowerMode == WiFiPowerModes.AUTOMATIC
                        && localDevice.WiFiConfig.ApStatus == BLConsts.WiFiApStatuses.CONNECTED)
                    || localDevice.Ethernet.WiFiPowerMode == WiFiPowerModes.ACTIVE_SCAN)
                {
                    questionString += Environment.NewLine + GlobalResource.WifiEnabledWarning;
                }
            }

            return MessageBoxViewModel.Show(questionString, m_settings.ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes;
        }

        /// <summary>
        /// Refuses to open while disconnected, while the bulk backup window is open, or when the
        /// target IP is the broadcast address 255.255.255.255. OpenBulkBackupWindow mirrors the
        /// mutual exclusion with the bulk backup window.
        /// </summary>
        private void OpenSwuWindow()
        {
            if (!IoC.Get<IDataAccess>().IsConnected)
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName,
                       MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            if (IoC.Get<IWindowFactory>().IsWindowOpened<IBulkBackup>(null, "BulkBackup"))
            {
                MessageBoxViewModel.Show("Features Bulk Backup and Software Upgrade cannot be opened simultaneously", m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            if (m_settings.IpAddress.Equals("255.255.255.255"))
            {
                MessageBoxViewModel.Show(
                    String.Format(GlobalResource.genMsg_IN_BROADCAST_UNSUPPORTED, "Software Upgrade"),
                    m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }
            // The package path comes from ISwuSettings when it is non-empty and otherwise from the
            // default manager package path; it is assigned before the window is created.
            IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>().SwuPackagePath = !string.IsNullOrEmpty(IoC.Get<ISwuSettings>().SwuPackagePath)
                    ? IoC.Get<ISwuSettings>().SwuPackagePath
                    : IoC.Get<ISwuStandAloneProvider>().SwuSourceHelper.GetDefaultPackagePath(GlobalConsts.eProjectType.MANAGER);

            bool isNewWindowOpened;
            ISwuMainWindow viewModel = IoC.Get<IWindowFactory>().CreateOrShowWindow<ISwuMainWindow>(null, out isNewWindowOpened, "SWU");
            // If the window already existed it is only shown again, so its device list is not
            // reinitialized.
            if (!isNewWindowOpened) return;

            List<IpCommunityPair> data = new List<IpCommunityPair>();
            // For an IBts local device, either IndirectSoftwareUpgrade or IsIndirectForSnmpRadius
            // selects the indirect list; for any other device only IndirectSoftwareUpgrade does.
            // For example, a non-IBts device with only IsIndirectForSnmpRadius set gets the direct
            // list.
            data = IoC.Get<IDataAccess>().DataLayer.LocalDevice is IBts
                ? (IoC.Get<ISwuSettings>().IndirectSoftwareUpgrade ||
                   IoC.Get<ISwuSettings>().IsIndirectForSnmpRadius ? CollectDeviceBaseDataForIndirectSwu() : CollectDevicesDataForSwu())
                : IoC.Get<ISwuSettings>().IndirectSoftwareUpgrade ? CollectDeviceBaseDataForIndirectSwu() : CollectDevicesDataForSwu();

            viewModel.Provider.InitDevicesForSwu(data);
        }

        /// <summary>
        /// Applies the same three guards as OpenSwuWindow with the two windows' roles swapped, but
        /// sets no package path.
        /// </summary>
        private void OpenBulkBackupWindow()
        {
            if (!IoC.Get<IDataAccess>().IsConnected)
            {
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            if (IoC.Get<IWindowFactory>().IsWindowOpened<ISwuMainWindow>(null, "SWU"))
            {
                MessageBoxViewModel.Show("Features Bulk Backup and Software Upgrade cannot be opened simultaneously", m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }

            if (m_settings.IpAddress.Equals("255.255.255.255"))
            {
                MessageBoxViewModel.Show(
                    String.Format(GlobalResource.genMsg_IN_BROADCAST_UNSUPPORTED, "Bulk Backup"),
                    m_settings.ManagerName, MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }
            bool isNewWindowOpened;
            IBulkBackup viewModel = IoC.Get<IWindowFactory>().CreateOrShowWindow<IBulkBackup>(null, out isNewWindowOpened, "BulkBackup");
            if (!isNewWindowOpened) return;
            List<IpCommunityPair> data = new List<IpCommunityPair>();
            // Unlike the SWU path, the device type is not checked here: either IndirectBackup or
            // IsIndirectForSnmpRadius selects the indirect list.
            if (!IoC.Get<ISwuSettings>().IndirectBackup && !IoC.Get<ISwuSettings>().IsIndirectForSnmpRadius)
            {
                data = CollectDevicesDataForSwu();
            }
            else
            {
                data = CollectDeviceBaseDataForIndirectSwu();
            }

            viewModel.Provider.InitDevicesForSwu(data);
        }

        /// <summary>
        /// The subscription is paired with the unsubscribe in OnDeactivate, so handlers do not
        /// accumulate across activate/deactivate cycles.
        /// </summary>
        protected override void OnActivate()
        {
            base.OnActivate();
            IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOffRequest += OnInvokeLogOff;
            CopyInputFile();
        }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            IoC.Get<IServiceLocator>().ServiceFactory<IAppAdministrationService>().LogOffRequest -= OnInvokeLogOff;
        }

        protected abstract void ShowHelp(); 

        /// <summary>
        /// ShowHelp backs HelpCommand; the availability checks receive a read-only mask to test
        /// against the device's state.
        /// </summary>
        protected abstract bool IsSwuAvailable(eReadOnlyStates readOnlyMode);

        protected abstract bool IsBulkBackupAvailable(eReadOnlyStates readOnlyMode);
    }
}
