/*
 * Hosts a WinForms MDI main form inside the WPF shell and mirrors that form's icon and title onto
 * the parent shell view model. On activation it gets a UI manager from the stand-alone provider,
 * hands it the MainForm property, runs the form and subscribes to its messages. Status and title
 * messages only refresh the parent's MainIcon and DisplayName. Any other message drops the
 * subscription and then handles logoff or close. A log-off disposes the manager and returns the
 * shell to login. A close either shuts the application down or, if the parent does not want to
 * exit, subscribes again. MainForm must be set before activation, and Parent must implement
 * IPelveTroViewModel.
 */
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxDALIntefaces;
using System.Diagnostics;

namespace PelveTro.Shell.ViewModels
{
    public class OldMainScreenViewModel : Screen, IMainScreenPtp
    {
        #region Ctor

        public OldMainScreenViewModel()
        {
            _settings = IoC.Get<IRuntimeSettings>();
        }

        #endregion

        #region Command

        public ICommand OpenWindowCommand
        {
            get
            {
                return ActionCommand<object>.When(a => true)
                    .Do(a =>
                    {
                        Trace.WriteLine("OldMainScreenViewModel::OpenWindowCommand executed.");
                    });
            }
        }

        #endregion

        protected override void OnActivate()
        {
            // ConnectMain must run first, because the next lines read _uiManager.MainForm, which
            // ConnectMain assigns.
            ConnectMain();

            _uiManager.MainForm.WinFormMesage += OnWinFormMesage;
            ((IPelveTroViewModel)Parent).MainIcon = _uiManager.MainForm.MainIcon;
            ((IPelveTroViewModel)Parent).DisplayName = _settings.ManagerName + " " + _uiManager.MainForm.MainTitle;

            base.OnActivate();
        }

        protected override void OnDeactivate(bool close)
        {
            // The null checks cover deactivation before any activation has set _uiManager.
            if (_uiManager != null && _uiManager.MainForm != null)
            {
                _uiManager.MainForm.WinFormMesage -= OnWinFormMesage;
            }

            base.OnDeactivate(close);
        }

        #region Internal API
        private IUIManager _uiManager;
        private readonly IRuntimeSettings _settings;

        private void ConnectMain()
        {
            _uiManager = IoC.Get<IPtp2KStandAloneProvider>().UIManager;
            // The form comes from the MainForm property, so a caller must set it before OnActivate
            // runs.
            _uiManager.MainForm = MainForm;
            _uiManager.RunMainForm(true);
        }

        public IfrmMDI MainForm { get; set; }

        private void OnWinFormMesage(IWinFormMainEventArgs e)
        {
            if (e.IsStatusChanged)
            {
                ((IPelveTroViewModel)Parent).MainIcon = _uiManager.MainForm.MainIcon;
                return;
            }

            if (e.IsTitleChanged)
            {
                ((IPelveTroViewModel)Parent).DisplayName = _settings.ManagerName + " " + _uiManager.MainForm.MainTitle;
                return;
            }

            // The handler is removed before the logoff and close branches, and only the
            // declined-close branch adds it back. A message with none of the four flags also
            // leaves it unsubscribed.
            _uiManager.MainForm.WinFormMesage -= OnWinFormMesage;
            if (e.IsLogOffRequired)
            {
                _uiManager.ClearMonitor();
                _uiManager.Dispose();
                IoC.Get<IDataAccess>().Logout();
                ((IPelveTroViewModel)Parent).ActivateLogin(false);
                return;
            }

            if (e.IsCloseRequired)
            {

                // The parent's WantToExit decides whether a close request ends the whole
                // application or is ignored.
                if (((IPelveTroViewModel)Parent).WantToExit)
                {
                    _uiManager.ClearMonitor();
                    _uiManager.Dispose();
                    ((IPelveTroViewModel)Parent).DeactivateItem(this, true);
                    Application.Current.Shutdown();
                }
                else
                {
                    _uiManager.MainForm.WinFormMesage += OnWinFormMesage;
                }
                return;
            }
        }

        public bool CanBeClosed
        {
            get
            {
                // Closing is allowed when no manager or form exists yet; otherwise the form
                // decides.
                return (_uiManager == null) || (_uiManager.MainForm == null) || (_uiManager.MainForm.CanClose());
            }
        }

        #endregion
    }
}
