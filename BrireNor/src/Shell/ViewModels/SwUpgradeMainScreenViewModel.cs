/*
 * Runs the upgrade window. The constructor takes the shared upgrade provider, puts it in tool mode
 * and reopens the provider's last package. Opening a package is asynchronous: PackageOpened gets
 * the result, reads the package properties, updates the device statuses and sets
 * IsPackageCompatible, which gates the start command. Starting creates a controller for the
 * package's project type, checks its notifications and starts the FTPS server; the run itself
 * begins only when the controller raises OnUploadFinished, either at once or after the chosen
 * delay. The controller is unhooked and disposed before each new start and when the window closes.
 */
using System;
using System.IO;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using Microsoft.Win32;
using BraveRo.Dialogs.ViewModels;
using BrireNor.Helpers;
using BrireNor.UpgradeTools;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace BrireNor.Shell.ViewModels
{
    /// <summary>
    /// The software-upgrade window (004 and 015 open it through SwuStandAloneProvider): the package
    /// (opened and read by PackageServiceProvider), the device list (SwuDeviceListViewModel on the
    /// shared ISoftwareUpgradeProvider) and the run: the controller of the package's project type
    /// (UpgradeProcessFactory) checks its warnings, starts the FTPS server and puts the package on it;
    /// when that is done the run starts, now or after the chosen delay.
    /// </summary>
    public class SwUpgradeMainScreenViewModel : Screen, ISwuMainWindow
    {
        private readonly WindowKey _key;
        private readonly ISoftwareUpgradeProvider _provider;
        private readonly PackageServiceProvider _packageService;
        /// <summary>
        /// The controller of the current run, or null when there is none. It is replaced on each
        /// start and cleared by DisposeController.
        /// </summary>
        private IUpgradeProcessController _controller;
        private bool _isPackageCompatible;

        public event Action OnClose;

        public SwUpgradeMainScreenViewModel(WindowKey key)
        {
            _key = key;
            // The provider comes from the singleton service factory, so the device list and the
            // other windows opening this screen share it.
            _provider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            _provider.ProviderMode = GlobalConsts.SwuProviderMode.Tool;
            _packageService = new PackageServiceProvider();
            DeviceList = new SwuDeviceListViewModel(_provider, _packageService);
            DisplayName = GlobalResource.swuTxtSwuTitle;
            // A null, empty or missing path only clears IsPackageCompatible, so the window opens
            // with start disabled and no message shown.
            OpenPackage(_provider.SwuPackagePath);
        }

        public ISoftwareUpgradeProvider Provider
        {
            get { return _provider; }
        }

        public PackageServiceProvider PackageService
        {
            get { return _packageService; }
        }

        public SwuDeviceListViewModel DeviceList { get; private set; }

        public bool IsPackageCompatible
        {
            get { return _isPackageCompatible; }
            private set
            {
                _isPackageCompatible = value;
                NotifyOfPropertyChange(() => IsPackageCompatible);
            }
        }

        public Action CloseItem { get; set; }

        public ICommand OpenPackageCommand
        {
            get
            {
                // Browsing is blocked during a run and while a package is still being opened.
                return ActionCommand.When(() => !_provider.IsSwuInProcess && !_packageService.IsBusy).Do(BrowsePackage);
            }
        }

        public ICommand StartCommand
        {
            get
            {
                // Start needs a compatible package, no run already going and at least one device
                // in the provider's list.
                return ActionCommand.When(() => IsPackageCompatible && !_provider.IsSwuInProcess && _provider.DevicesForSwu.Count > 0).Do(StartSwu);
            }
        }

        public ICommand StopCommand
        {
            // Stop is also offered while a delayed run is only waiting for its start time.
            get { return ActionCommand.When(() => _provider.IsSwuInProcess || _provider.DelayedSwuInProcess).Do(StopSwu); }
        }

        private void BrowsePackage()
        {
            var dialog = new OpenFileDialog { CheckFileExists = true, Filter = GlobalResource.swuTxtFilterSwuFiles + " (*.swu)|*.swu" };
            if (dialog.ShowDialog() == true)
            {
                OpenPackage(dialog.FileName);
            }
        }

        /// <summary>Opens a package and, when it is valid, reads it and checks the devices against it.</summary>
        public void OpenPackage(string packagePath)
        {
            if (string.IsNullOrEmpty(packagePath) || !File.Exists(packagePath))
            {
                // No message is shown here, unlike a package that fails to open or read.
                IsPackageCompatible = false;
                return;
            }
            _provider.SwuPackagePath = packagePath;
            // The previous package's extracted files are cleared before the new one is opened.
            _packageService.CleanUp();
            // Both busy flags stay set until PackageOpened clears them, which blocks browsing and
            // shows loading while the package is opened.
            _packageService.IsBusy = true;
            _provider.IsLoadingPackage = true;
            _packageService.OpenSwuPackage(packagePath, PackageOpened);
        }

        private void PackageOpened(bool isValid)
        {
            bool compatible = false;
            // Because of short-circuiting, an invalid package leaves compatible false. For
            // example, isValid false shows the incompatible-version message, while a valid package
            // whose XML read returns false with compatible true shows the corrupted-package
            // message.
            if (isValid && _packageService.UpdateSwuPropertiesFromXml(out compatible))
            {
                // These updates read the extracted package at SwuSourcePath, so they must follow a
                // successful open.
                _packageService.UpdateSwuOemProperty(SwuProcessHelper.SwuSourcePath);
                _packageService.UpdateIsUlcPackageExistProperty(SwuProcessHelper.SwuSourcePath);
                _packageService.UpdateIsUlcDuoPackageExistProperty(SwuProcessHelper.SwuSourcePath);
                // Device statuses are rechecked against the new package's project type,
                // generation-4 validation, ULC content and release.
                _provider.UpdateDevicesStatus(_packageService.PackageProjectType, _packageService.Gen4CompatibilityValidation,
                    _packageService.IsUlcPackageExist, _packageService.IsUlcDuoPackageExists, _packageService.ReleaseNumber);
                IsPackageCompatible = true;
            }
            else
            {
                IsPackageCompatible = false;
                MessageBoxViewModel.Show(compatible ? GlobalResource.ERROR_3004_PackageSWUCorrupted : GlobalResource.ERROR_3024_PackageSWUIncompatibleVersion,
                    GlobalResource.swuTxtSwuTitle, MessageBoxButton.OK, MessageBoxImage.None);
            }
            // Both flags are cleared on either branch, which re-enables browsing after any result.
            _packageService.IsBusy = false;
            _provider.IsLoadingPackage = false;
        }

        /// <summary>Starts a run: warnings, FTPS server and package upload; the devices follow in ControllerUploadFinished.</summary>
        public void StartSwu()
        {
            // Any controller from an earlier run is unhooked and disposed first, so its upload
            // event cannot start devices twice.
            DisposeController();
            _controller = UpgradeProcessFactory.GetProcessController(_provider, _packageService);
            // A null controller means no controller exists for the package's project type, which
            // is reported as an incompatible package.
            if (_controller == null)
            {
                MessageBoxViewModel.Show(GlobalResource.ERROR_3024_PackageSWUIncompatibleVersion, GlobalResource.swuTxtSwuTitle,
                    MessageBoxButton.OK, MessageBoxImage.None);
                return;
            }
            // A false result ends the start and disposes the new controller, so no FTPS server is
            // started.
            if (!_controller.CheckNotifications())
            {
                DisposeController();
                return;
            }
            _provider.IsAfterSwu = false;
            // The handler is attached before the server starts, so a fast upload cannot finish
            // before anyone is listening.
            _controller.OnUploadFinished += ControllerUploadFinished;
            _controller.StartFtpsServer();
        }

        private void ControllerUploadFinished()
        {
            // A local copy is used because a stop or close can set _controller to null while this
            // handler runs.
            var controller = _controller;
            if (controller == null)
            {
                return;
            }
            if (_provider.IsDelayedSwuChosen)
            {
                // DelayedSwuInProcess is set first so the stop command is enabled during the wait.
                _provider.DelayedSwuInProcess = true;
                controller.StartDelayedSwu(_provider.TimeForDelay);
            }
            else
            {
                controller.StartProcess();
            }
        }

        private void StopSwu()
        {
            if (_controller != null)
            {
                _controller.StopProcess();
            }
            // A pending delayed request is cancelled even when there is no controller.
            _provider.CancelDelayedSwuRequest();
        }

        private void DisposeController()
        {
            if (_controller != null)
            {
                // The handler is detached before Dispose so a disposed controller cannot call back
                // into this window.
                _controller.OnUploadFinished -= ControllerUploadFinished;
                _controller.Dispose();
                _controller = null;
            }
        }

        /// <summary>The window stays open while a run goes on.</summary>
        public override void CanClose(Action<bool> callback)
        {
            // While a run is going on, closing is refused with a message and the callback gets
            // false.
            if (_provider.IsSwuInProcess)
            {
                MessageBoxViewModel.Show(GlobalResource.ERROR_3013_CannotCloseSWUForm, GlobalResource.swuTxtSwuTitle, MessageBoxButton.OK, MessageBoxImage.None);
                callback(false);
                return;
            }
            callback(true);
        }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            // Deactivation without closing, such as losing focus, keeps the controller and the
            // package.
            if (!close)
            {
                return;
            }
            DisposeController();
            _packageService.CleanUp();
            // The handler is copied to a local so an unsubscription between the check and the call
            // cannot cause a null call.
            var handler = OnClose;
            if (handler != null)
            {
                handler();
            }
        }

        public void BringToFront()
        {
            // Nothing happens when the view is not a Window or has not been created yet.
            var view = GetView() as Window;
            if (view != null)
            {
                view.Activate();
            }
        }
    }
}
