/*
 * Tells the user whether a newer manager version is available and lets them open its link. The
 * constructor resolves runtime settings and the web updates manager from the IoC container and
 * fills the bound text once. When there is no manager, or its updates data does not ask for
 * notification, only the not-available message is set and the link and versions stay empty. After
 * that, the commands either close the dialog or open the link.
 */
using Caliburn.Micro;
using System;
using WmuxDALIntefaces;
using WmuxCommonCS;
using System.Windows.Input;
using LogoFX.Infra;

namespace PelveTro.Dialogs.ViewModels
{
    class CheckUpdatesViewModel : Screen
    {
        public CheckUpdatesViewModel()
        {
            _settings = IoC.Get<IRuntimeSettings>();
            var dataAccess = IoC.Get<IDataAccess>();
            // DataLayer may be absent, which leaves _webManager null; the next check treats that
            // as no update.
            if (dataAccess.DataLayer != null)
            {
                _webManager = dataAccess.DataLayer.WebUpdatesMngr;
            }
            DisplayName = GlobalResource.cfuFrmTitle;
            if (_webManager == null || !_webManager.UpdatesData.Notify)
            {
                Info = String.Format(GlobalResource.cfuNotAvailableMsg, GlobalConsts.WmuxProductName);
                return;
            }

            UpdatesLink = _webManager.UpdatesData.ManagerURL;
            Info = String.Format(GlobalResource.cfuAvailableMsg, GlobalConsts.WmuxProductName);
            // Pairs the running version from settings with the version offered in the updates
            // data.
            Versions = String.Format(GlobalResource.cfuVersions, _settings.Version, _webManager.UpdatesData.ManagerVersion);
        }

        public string UpdatesLink
        {
            get { return _link; }

            private set
            {
                _link = value;
                NotifyOfPropertyChange(() => UpdatesLink);
            }
        }

        public string Info
        {
            get { return _info; }

            private set
            {
                _info = value;
                NotifyOfPropertyChange(() => Info);
            }
        }

        public string Versions
        {
            get { return _versions; }
            private set
            {
                _versions = value;
                NotifyOfPropertyChange(() => Versions);
            }
        }

        public ICommand OkCommand
        {
            get
            {
                // OK and Cancel behave the same way; neither one changes any state before closing.
                return ActionCommand<object>.When(a => true).Do(a => { TryClose(); });
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true).Do(a => { TryClose(); });
            }
        }

        public ICommand NavigateToLink
        {
            get
            {
                // The command stays disabled whenever no link was set, which covers the
                // not-available path.
                return ActionCommand<object>.When(a => !string.IsNullOrEmpty(UpdatesLink)).Do(a =>
                {
                    Navigate();
                });
            }
        }

        private void Navigate()
        {
            // Launches the link through Process.Start; if the process cannot be started, the
            // exception propagates out of the command.
            System.Diagnostics.Process.Start(UpdatesLink);
        }

        private IRuntimeSettings _settings = null;
        private IWebUpdatesManager _webManager;
        /// <summary>
        /// Empty defaults keep the bindings showing blank text on the not-available path.
        /// </summary>
        private string _link = string.Empty;
        private string _info = string.Empty;
        private string _versions = string.Empty;
    }
}
