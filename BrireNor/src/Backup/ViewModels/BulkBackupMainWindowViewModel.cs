using System;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using BraveRo.Dialogs.ViewModels;
using BrireNor.Shell.ViewModels;
using BrireNor.UpgradeTools;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace BrireNor.Backup.ViewModels
{
    /// <summary>
    /// The bulk-backup window (004 and 015 open it through SwuStandAloneProvider): the device list on
    /// the shared ISoftwareUpgradeProvider and a run of BackupProcessController (UpgradeProcessFactory
    /// with no package), which starts the FTPS server that the Linux units upload their backups to
    /// and backs up each device into ISwuSettings.BulkBakupFolder.
    /// </summary>
    public class BulkBackupMainWindowViewModel : Screen, IBulkBackup
    {
        private readonly WindowKey _key;
        private readonly ISoftwareUpgradeProvider _provider;
        private IUpgradeProcessController _controller;

        public event Action OnClose;

        public BulkBackupMainWindowViewModel(WindowKey key)
        {
            _key = key;
            _provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            _provider.ProviderMode = GlobalConsts.SwuProviderMode.BackupAndRestore;   // BackupProcessController: BulkBakupFolder (Tool: the periodic logging's folder)
            DeviceList = new SwuDeviceListViewModel(_provider, new PackageServiceProvider());
            DisplayName = "Backup";
        }

        public ISoftwareUpgradeProvider Provider
        {
            get { return _provider; }
        }

        public SwuDeviceListViewModel DeviceList { get; private set; }

        public string BackupFolder
        {
            get { return IoC.Get<ISwuSettings>().BulkBakupFolder; }
            set
            {
                IoC.Get<ISwuSettings>().BulkBakupFolder = value;
                NotifyOfPropertyChange(() => BackupFolder);
            }
        }

        public Action CloseItem { get; set; }

        public ICommand StartCommand
        {
            get
            {
                return ActionCommand.When(() => !_provider.IsSwuInProcess && _provider.DevicesForSwu.Count > 0 && !string.IsNullOrEmpty(BackupFolder))
                    .Do(StartBackup);
            }
        }

        public ICommand StopCommand
        {
            get { return ActionCommand.When(() => _provider.IsSwuInProcess).Do(() => _controller.StopProcess()); }
        }

        public void StartBackup()
        {
            DisposeController();
            _provider.IsAfterSwu = false;
            _controller = UpgradeProcessFactory.GetProcessController(_provider, null);
            _controller.OnFtpServerStarted += ControllerFtpServerStarted;
            _controller.StartFtpsServer();
        }

        private void ControllerFtpServerStarted()
        {
            if (_controller != null)
            {
                _controller.StartProcess();
            }
        }

        private void DisposeController()
        {
            if (_controller != null)
            {
                _controller.OnFtpServerStarted -= ControllerFtpServerStarted;
                _controller.Dispose();
                _controller = null;
            }
        }

        public override void CanClose(Action<bool> callback)
        {
            if (_provider.IsSwuInProcess)
            {
                MessageBoxViewModel.Show(GlobalResource.ERROR_3013_CannotCloseSWUForm, DisplayName, MessageBoxButton.OK, MessageBoxImage.None);
                callback(false);
                return;
            }
            callback(true);
        }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            if (!close)
            {
                return;
            }
            DisposeController();
            var handler = OnClose;
            if (handler != null)
            {
                handler();
            }
        }

        public void BringToFront()
        {
            var view = GetView() as Window;
            if (view != null)
            {
                view.Activate();
            }
        }
    }
}
