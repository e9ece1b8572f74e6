/*
 * Hosts the application's main window: it keeps one current page and swaps it as the FTA
 * controller reports application state changes. It also shows error, close and About pop-ups and
 * opens the side windows for preferences and connection settings. The constructor takes the
 * controller, shared data and settings from IoC, registers a screen manager over this window, and
 * starts on the login page. Once the view loads, the controller starts. Controller events are
 * handled only between activation and deactivation. Alignment pages open only after
 * FtaLinkStateResolver reports success, and some also wait for Controller.InitConfigHelper, whose
 * callback switches the page through Dispatch.OnUiThread.
 */
using System;
using System.Diagnostics;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using VelmeVan.AntAlignment.ViewModels;
using VelmeVan.Commission.ViewModels;
using VelmeVan.Surveyor.ViewModels;

namespace VelmeVan.Pages.ViewModels
{
    /// <summary>
    /// The View-Model class for the hosting window.
    /// </summary>
    public class HostingWindowViewModel : Screen, IFtaScreenManagerOwner
    {
        #region Fields

        /// <summary>
        /// Backing field for the displayed page. Constructor and method code assign it only through
        /// CurrentPage, so every replaced page is disposed and the controller is told the new
        /// navigation item.
        /// </summary>
        private ObjectViewModel _currentPage;
        private NavigationPageViewModel _navigationPage;
        /// <summary>
        /// True while an asynchronous link-state check or config-helper initialisation is pending.
        /// The callbacks reset it to false.
        /// </summary>
        private bool _isInProcess;
        private bool _isConnectionToServerParamsVisible;
        private bool _isConnectionToDeviceParamsVisible;
        private bool _isFtaMessageBoxVisible;

        private string _errorPagePopUpText;

        private FtaPreferencesPageViewModel _preferencesPage;
        /// <summary>
        /// Backing field for IsPreferencesOpen. Its setter also clears the preferences fields
        /// whenever it is set to false.
        /// </summary>
        private bool _isPreferencesOpens;
        private bool _isOnTop;

        #endregion

        #region Properties

        public bool IsInProcess
        {
            get { return _isInProcess; }
            set
            {
                _isInProcess = value;
                NotifyOfPropertyChange(() => IsInProcess);
            }
        }

        public bool IsConnectionToServerParamsVisible
        {
            get { return _isConnectionToServerParamsVisible; }
            set
            {
                _isConnectionToServerParamsVisible = value;
                NotifyOfPropertyChange(() => IsConnectionToServerParamsVisible);
            }
        }

        public bool IsConnectionToDeviceParamsVisible
        {
            get { return _isConnectionToDeviceParamsVisible; }
            set
            {
                _isConnectionToDeviceParamsVisible = value;
                NotifyOfPropertyChange(() => IsConnectionToDeviceParamsVisible);
            }
        }

        public bool IsFtaMessageBoxVisible
        {
            get { return _isFtaMessageBoxVisible; }
            set
            {
                _isFtaMessageBoxVisible = value;
                NotifyOfPropertyChange(() => IsFtaMessageBoxVisible);
            }
        }

        public bool IsPreferencesOpen
        {
            get { return _isPreferencesOpens; }
            set
            {
                // Every assignment of false clears the preferences page, even if it was already
                // closed, as OnDeactivate does. PreferencesPage must therefore already exist, and
                // the constructor creates it before any close can happen.
                if (!value)
                {
                    PreferencesPage.ClearAllFields();
                }
                _isPreferencesOpens = value;
                NotifyOfPropertyChange(() => IsPreferencesOpen);
            }
        }

        /// <summary>
        /// Not set directly by pages; BringToFront pulses it.
        /// </summary>
        public bool IsOnTop
        {
            get { return _isOnTop; }
            set
            {
                _isOnTop = value;
                NotifyOfPropertyChange(() => IsOnTop);
            }
        }

        public string ErrorPagePopUpText
        {
            get { return _errorPagePopUpText; }
            set
            {
                _errorPagePopUpText = value;
                NotifyOfPropertyChange(() => ErrorPagePopUpText);
            }
        }

        /// <summary>
        /// Gets or sets the different pages content
        /// </summary>
        public ObjectViewModel CurrentPage
        {
            get { return _currentPage; }
            set
            {
                // The old page is kept so it can be disposed last. The new page is stored,
                // reported to the controller and published to the view first, and only then is the
                // previous instance torn down. On the first assignment from the constructor,
                // tmpPage is null and nothing is disposed.
                ObjectViewModel tmpPage = _currentPage;
                _currentPage = value;
                NotifyControllerOnNavigationChange();
                NotifyOfPropertyChange(() => CurrentPage);
                if (tmpPage != null)
                {
                    tmpPage.Dispose();
                }
            }
        }

        /// <summary>
        /// Represents a page that show the list of windows/dialogs that may be activated
        /// at the same time as one part of the application is active
        /// </summary>
        public NavigationPageViewModel NavigationPage
        {
            get { return _navigationPage; }
            set
            {
                _navigationPage = value;
                NotifyOfPropertyChange(() => NavigationPage);
            }
        }

        /// <summary>
        /// Represents a page that show the Preferences view  at the left side.
        /// </summary>
        public FtaPreferencesPageViewModel PreferencesPage
        {
            get { return _preferencesPage; }
            set
            {
                _preferencesPage = value;
                NotifyOfPropertyChange(() => PreferencesPage);
            }
        }

        /// <summary>
        /// Plain auto-properties with no change notification: the constructor sets them once and
        /// nothing here replaces them.
        /// </summary>
        public ObjectViewModel ConnectionToServerPage { get; set; }
        public ObjectViewModel ConnectionToDevicePage { get; set; }

        /// <summary>
        /// Set only for the WorkingOrders and RemoteMonitoring states, and cleaned up and cleared
        /// in OnDeactivate.
        /// </summary>
        public WorkingOrderHolderViewModel WorkingOrderHolderPage { get; private set; }

        /// <summary>
        /// Get or sets the application settings.
        /// </summary>
        public IRuntimeSettings Settings { get; private set; }

        /// <summary>
        /// Gets or sets the FTA communication controller.
        /// </summary>
        public IFtaProcessController Controller { get; private set; }

        /// <summary>
        /// Gets or sets the FTA shared data
        /// </summary>
        public IFtaSharedDataService SharedData { get; private set; }

        /// <summary>
        /// Gets or sets the company name
        /// </summary>
        public string CompanyName { get; private set; }

        #endregion

        #region Commands

        /// <summary>
        /// Each read of a command property builds a new ActionCommand around the action.
        /// </summary>
        public ICommand CloseWindowCommand { get { return ActionCommand.Do(CloseWindow); } }

        /// <summary>
        /// Only hides the message box and leaves ErrorPagePopUpText in place, unlike CloseError,
        /// which also clears the text.
        /// </summary>
        public ICommand CloseErrorCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    IsFtaMessageBoxVisible = false;
                });
            }
        }

        public ICommand ShowConnectionToServerParametersCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    IsConnectionToServerParamsVisible = true;
                });
            }
        }

        public ICommand ShowConnectionToDeviceParametersCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    IsConnectionToDeviceParamsVisible = true;
                });

            }
        }

        public ICommand ActivateKeyBoardCommand { get { return ActionCommand.Do(ActivateKeyBoard); } }

        #endregion

        #region Consrtuctor

        public HostingWindowViewModel()
        {
            // These services must be assigned before CurrentPage is first set, because the setter
            // calls NotifyControllerOnNavigationChange, which reads Controller and SharedData.
            SharedData = IoC.Get<IFtaSharedDataService>();
            Controller = IoC.Get<IDataAccess>().FtaController;
            Settings = IoC.Get<IRuntimeSettings>();
            // The screen manager gets this view model as its IFtaScreenManagerOwner and is stored
            // on the shared data service, where other code can reach it.
            SharedData.ScreenManager = new FtaScreenManager(this);

            // The application starts at the login page. Later state changes replace it with new
            // instances rather than reusing this one.
            CurrentPage = new FtaLoginScreenViewModel();
            PreferencesPage = new FtaPreferencesPageViewModel();
            NavigationPage = new NavigationPageViewModel();
            ConnectionToServerPage = new ConfigureConnectionToServerViewModel();
            ConnectionToDevicePage = new ConfigureConnectionToDeviceViewModel();
            CompanyName = GlobalConsts.LanmeraCompany;
            // The window title is the company constant followed by " WinTouch".
            DisplayName = CompanyName + " WinTouch";

        }

        #endregion

        #region Event handlers

        protected override void OnViewLoaded(object view)
        {
            // The controller starts only after the view exists, so the state events it raises find
            // a loaded window.
            Controller.StartApplication();
        }

        protected override void OnActivate()
        {
            // Each subscription made here is removed in OnDeactivate, so the handlers run only
            // while the screen is active.
            Controller.ApplicationStateChanged += ControllerOnApplicationStateChanged;
            Controller.ServerCommunicationError += ControllerOnServerCommunicationError;
            Controller.NavigationItemChanged += ControllerOnNavigationItemChanged;
            SharedData.OnShowAppAboutRequested += SharedDataOnShowAppAboutRequested;
        }

        protected override void OnDeactivate(bool close)
        {
            Controller.ApplicationStateChanged -= ControllerOnApplicationStateChanged;
            Controller.ServerCommunicationError -= ControllerOnServerCommunicationError;
            Controller.NavigationItemChanged -= ControllerOnNavigationItemChanged;
            SharedData.OnShowAppAboutRequested -= SharedDataOnShowAppAboutRequested;

            // The working-order holder gets explicit CleanUp on deactivation. CurrentPage may
            // still refer to the same instance.
            if (WorkingOrderHolderPage != null)
            {
                WorkingOrderHolderPage.CleanUp();
                WorkingOrderHolderPage = null;
            }

            // Closing the preferences pane also wipes its fields through the IsPreferencesOpen
            // setter.
            IsPreferencesOpen = false;
        }

         #endregion

        #region Rest of the Stuff

        /// <summary>
        /// Occurs when controller informs that another navigation item was invoked. 
        /// The appropriate action will be performed. 
        /// In case of a Preferences item, the Preferences window will appear 
        /// </summary>
        /// <param name="navigationItem"></param>
        private void ControllerOnNavigationItemChanged(NavigationItems navigationItem)
        {
            // Only the Preferences item is handled here. Other navigation items are ignored by
            // this window.
            if (navigationItem == NavigationItems.Preferences)
            {
                IsPreferencesOpen = true;
            }
        }

        /// <summary>
        /// The preferences' About: the pop-up shows the application's name, version and build.
        /// </summary>
        private void SharedDataOnShowAppAboutRequested()
        {
            // Builds two lines: the localized About caption with the application name, then, for
            // example, "Version: 3.1 (Build 42)" from Settings.Version and Settings.Build.
            ErrorPagePopUpText = GlobalResource.frmAboutMsg_About + " " + SharedData.ApplicationName + Environment.NewLine +
                                 "Version: " + Settings.Version + " (Build " + Settings.Build + ")";
            IsFtaMessageBoxVisible = true;
        }

        /// <summary>
        /// Switch the current page according to the new application state
        /// </summary>
        /// <param name="state"></param>
        private void ControllerOnApplicationStateChanged(FtaApplicationStates state)
        {
            // The map notification is switched off on every state change. Only the working-order
            // states turn it back on after their page is in place.
            NavigationPage.NotifyOnMap = false;
            switch (state)
            {
                case FtaApplicationStates.Login:
                    CurrentPage = new FtaLoginScreenViewModel();
                    return;
                case FtaApplicationStates.ModeSelection:
                    // Entering mode selection closes any open preferences pane, which also clears
                    // its fields.
                    IsPreferencesOpen = false;
                    CurrentPage = new FtaModeSelectionScreenViewModel();
                    return;
                case FtaApplicationStates.WorkingOrders:
                case FtaApplicationStates.RemoteMonitoring:
                    // A new holder is created and initialised for each entry into these states,
                    // before it becomes CurrentPage. The setter then disposes the previous page.
                    WorkingOrderHolderPage = new WorkingOrderHolderViewModel();
                    WorkingOrderHolderPage.Init();
                    CurrentPage = WorkingOrderHolderPage;
                    NavigationPage.NotifyOnMap = true;
                    return;
                case FtaApplicationStates.AntennaAlignment:
                    // When a software upgrade is required, the alignment state is ignored and the
                    // current page stays as it is.
                    if (SharedData.SwuRequired)
                    {
                        return;
                    }
                    OnActivateAntennaAlignmentView();
                    return;
                case FtaApplicationStates.Closing:
                    // Closing disposes the current page but leaves the reference in place. No new
                    // page is assigned.
                    CurrentPage.Dispose();
                    return;
                default:
                    return;
            }
        }
       
        /// <summary>
        /// Show ServerCommunicationError
        /// </summary>
        /// <param name="status"></param>
        private void ControllerOnServerCommunicationError(WorkingOrderDownloadStatus status)
        {
            string msg;
            switch (status)
            {
                // Success outcomes return without any dialog.
                case WorkingOrderDownloadStatus.Success:
                case WorkingOrderDownloadStatus.UploadSuccess:
                case WorkingOrderDownloadStatus.ConfigNotchanged:
                    return;
                case WorkingOrderDownloadStatus.NoConnectionToServer:
                    msg = "No connection to server. Verify internet connectivity";
                    break;
                case WorkingOrderDownloadStatus.CommunicationProblem:
                    msg = "Communication problem";
                    break;
                case WorkingOrderDownloadStatus.SoftwareUgradeInProgress:
                    msg = "Software Upgrade required";
                    break;
                case WorkingOrderDownloadStatus.ProjectNotExist:
                    msg = "Project not found";
                    break;
                case WorkingOrderDownloadStatus.ProjectHasNoOrders:
                    msg = "Project contains no orders";
                    break;
                case WorkingOrderDownloadStatus.InternalError:
                    msg = "Internal Error";
                    break;
                default:
                    // Unlisted statuses show their enum name, for example "Internal error
                    // (Timeout)." for a value named Timeout.
                    msg = string.Format("Internal error ({0}).", status);
                    break;
            }

            var item = new FtaMessageBoxViewModel()
            {
                FeatureName = SharedData.ApplicationName,
                IsErrorNotification = true,
                ErrorMessage = msg
            };
            // The error dialog is shown modally through the window manager.
            IoC.Get<IWindowManager>().ShowDialog(item);
        }

        /// <summary>
        /// Invoke antenna alignment or config and alignment view
        /// according the the application mode
        /// </summary>
        private void ShowAntennaAlignmentView()
        {
            // Only the SurveyAndInstall and InstallOnly modes open alignment. In any other mode,
            // this method does nothing and IsInProcess stays false.
            FtaModes mode = SharedData.FtaWorkingMode;
            if (mode == FtaModes.SurveyAndInstall || mode == FtaModes.InstallOnly)
            {
                IsInProcess = true;
                // The page switch runs in the InitConfigHelper callback, wrapped in
                // Dispatch.OnUiThread, so the new view model is created and published on the UI
                // thread and the busy flag is cleared there.
                Controller.InitConfigHelper(() => Dispatch.OnUiThread(() =>
                 {
                     IsInProcess = false;
                     CurrentPage = new AntennaAlignmenFtaMainViewModel();
                 }));
            }
        }
     
        private void ShowPostAlignmentView()
        {
            // SurveyAndInstall waits for the config helper before showing the site survey.
            // InstallOnly opens commissioning at once. Other modes leave the page unchanged.
            switch (SharedData.FtaWorkingMode)
            {
                case FtaModes.SurveyAndInstall:
                    IsInProcess = true;
                    Controller.InitConfigHelper(() => Dispatch.OnUiThread(() =>
                    {
                        IsInProcess = false;
                        CurrentPage = new SiteSurveyPageViewModel();
                    }));
                    return;
                case FtaModes.InstallOnly:
                    CurrentPage = new CommissionPageViewModel();
                    return;

            }
        }

        /// <summary>
        /// Show error message
        /// </summary>
        private void ShowError(string error)
        {
            // Builds the same error message box shape as ControllerOnServerCommunicationError,
            // with the resolver's error text as the message.
            var item = new FtaMessageBoxViewModel()
            {
                FeatureName = SharedData.ApplicationName,
                IsErrorNotification = true,
                ErrorMessage = error
            };
            IoC.Get<IWindowManager>().ShowDialog(item);
        }

        /// <summary>
        /// User closes the windows.
        /// Close application and all pages.
        /// </summary>
        private void CloseWindow()
        {
            // Asks for confirmation in a modal dialog. IsApproved is read only after ShowDialog
            // returns, and a declined dialog leaves everything running.
            var popUp = new FtaMessageBoxViewModel()
            {
                IsCloseNotification = true,
                FeatureName = SharedData.ApplicationName
            };
            IoC.Get<IWindowManager>().ShowDialog(popUp);
            if (!popUp.IsApproved)
            {
                return;
            }
            // A running test is finished before the controller stops. The page is then disposed
            // and the window closed, in that order.
            if (IoC.Get<IDataAccess>().FtaController.IsAnyTestRunning)
            {
                IoC.Get<IDataAccess>().FtaController.FinishTest();
            }
            Controller.StopApplication();
            CurrentPage.Dispose();
            TryClose();
        }

        /// <summary>
        /// Use the controller for notifying naviagation item change
        /// </summary>
        private void NotifyControllerOnNavigationChange()
        {
            // The checks run independently and depend on the page type and, for some pages, the
            // working mode. For example, an AntennaAlignmenFtaMainViewModel in InstallOnly mode
            // reports AntennaConfigurationAndAlignment. Login and mode-selection pages report no
            // item.
            if (_currentPage is CommissionPageViewModel)
            {
                Controller.IvokeNavigationItemChange(NavigationItems.Commission);
            }
            if (_currentPage is SiteSurveyPageViewModel)
            {
                Controller.IvokeNavigationItemChange(NavigationItems.Surveyor);
            }
            if (_currentPage is AntennaAlignmenFtaMainViewModel &&
                SharedData.FtaWorkingMode == FtaModes.SurveyAndInstall)
            {
                Controller.IvokeNavigationItemChange(NavigationItems.AntennaAlignment);
            }
            if (_currentPage is AntennaAlignmenFtaMainViewModel &&
                SharedData.FtaWorkingMode == FtaModes.InstallOnly)
            {
                Controller.IvokeNavigationItemChange(NavigationItems.AntennaConfigurationAndAlignment);
            }
            // Working-order pages report the map list in RemoteMonitoring mode and the plain list
            // in any other mode.
            if (_currentPage is WorkingOrderHolderViewModel &&
                SharedData.FtaWorkingMode == FtaModes.RemoteMonitoring)
            {
                Controller.IvokeNavigationItemChange(NavigationItems.ListOfWorkingOrdersInMap);
            }
            else if (_currentPage is WorkingOrderHolderViewModel)
            {
                Controller.IvokeNavigationItemChange(NavigationItems.ListOfWorkingOrders);
            }
        }

        /// <summary>
        /// Bring the windows to top of all other applications.
        /// </summary>
        internal void BringToFront()
        {
            // Two notifications fire in a row, so a binding sees true followed by false. The
            // stored value ends as false.
            IsOnTop = true;
            IsOnTop = false;
        }

        #endregion

        #region Method for pages communication

        public void ActivateKeyBoard()
        {
            try
            {
                // Tries the tablet touch keyboard at its fixed install path first. Any exception
                // falls back to the classic on-screen keyboard, and an exception from that second
                // start is not caught.
                Process.Start(@"C:\Program Files\Common Files\Microsoft Shared\ink\TabTip.exe");
            }
            catch (Exception)
            {
                Process.Start("osk.exe");
            }
        }

        public void CloseError()
        {
            // Clears the pop-up text as well as hiding it, so the next About or error message
            // starts from an empty string.
            ErrorPagePopUpText = string.Empty;
            IsFtaMessageBoxVisible = false;
        }

        /// <summary>
        /// Invoke site survey or commission view according to the survey mode
        /// Called from the Antenna alignment view when the repeat test button
        /// is pressed
        /// </summary>
        public void OnRepeatPostALignmentTest()
        {
            // Unlike ShowPostAlignmentView, a repeated test switches pages directly, without
            // calling InitConfigHelper first. Modes other than these two leave the page unchanged.
            switch (SharedData.FtaWorkingMode)
            {
                case FtaModes.SurveyAndInstall:
                    CurrentPage = new SiteSurveyPageViewModel();
                    return;
                case FtaModes.InstallOnly:
                    CurrentPage = new CommissionPageViewModel();
                    return;
                default:
                    return;
            }
        }

        /// <summary>
        /// Ask for link state and invoke Antenna alignment
        /// </summary>
        public void OnActivateAntennaAlignmentView()
        {
            // The busy flag stays set until the resolver's callback. On success,
            // ShowAntennaAlignmentView may set it again while the config helper initialises.
            IsInProcess = true;
            FtaLinkStateResolver.Resolve(BLConsts.eCpeStates.LinkDown, true, (success, error) =>
            {
                IsInProcess = false;
                if (success)
                {
                    ShowAntennaAlignmentView();
                    return;
                }
                // On failure, the error is shown first. The controller then re-aggregates the
                // connection state so the displayed state matches the device again.
                ShowError(error);

                //refresh state
                IoC.Get<IDataAccess>().FtaController.AggregateConnectionState();
            });
        }

        /// <summary>
        /// Ask for link state and invoke postt alignemnet view
        /// </summary>
        public void OnActivatePostAlignmentView()
        {
            // LinkDown is the default and is used for every mode except SurveyAndInstall. In that
            // mode, a CPE data layer also keeps LinkDown.
            BLConsts.eCpeStates state = BLConsts.eCpeStates.LinkDown;

            if (SharedData.FtaWorkingMode == FtaModes.SurveyAndInstall)
            {
                var dal = IoC.Get<IDataAccess>().DataLayer;
                if (dal is ICpeDataLayer)
                {
                    state = BLConsts.eCpeStates.LinkDown;    
                }
                else
                {
                    // The direct cast requires the surveyor's HbsDevice to implement IBts. If the
                    // BTS surveys via evaluation, LinkDown is used; otherwise ScanOrLinkUp is
                    // used.
                    var bts = (IBts)dal.SiteSurveyor.HbsDevice;
                    state = bts.Support.SurveyViaEval ? BLConsts.eCpeStates.LinkDown : BLConsts.eCpeStates.ScanOrLinkUp;
                }
            }

            // Passes false where the antenna alignment path passes true. On failure, it shows the
            // error and refreshes the connection state, as that path does.
            FtaLinkStateResolver.Resolve(state, false, (success, error) =>
            {
                IsInProcess = false;
                if (success)
                {
                    ShowPostAlignmentView();
                    return;
                }
                ShowError(error);

                //refresh state
                IoC.Get<IDataAccess>().FtaController.AggregateConnectionState();

            });


        }

        #endregion

        #region Popup windows

        //close preferences page
        public void OnClosePreferences()
        {
            // After closing, the navigation item of the current page is sent to the controller
            // again, so the controller's selection moves back from Preferences to the visible
            // page.
            IsPreferencesOpen = false;
            NotifyControllerOnNavigationChange();
        }

        public void OnCloseConnectionToServerWindow()
        {
            // Only hides the server connection window. Its view model is kept for the next time it
            // opens.
            IsConnectionToServerParamsVisible = false;
        }

        public void OnCloseConnectionToDeviceWindow()
        {
            // Only hides the device connection window. ConnectionToDevicePage keeps its instance.
            IsConnectionToDeviceParamsVisible = false;
        }

        #endregion
    }
}
