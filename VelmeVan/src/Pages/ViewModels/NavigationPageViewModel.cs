/*
 * Drives the navigation menu that switches between the map, antenna alignment, survey tests,
 * commissioning and preferences. Every command returns at once while a test is running or
 * Preferences is open. The page-switching commands also ignore a click on the page already shown.
 * They then run a validator over the connected equipment, the chosen order and the connection type
 * before the screen manager activates the target view. CurrentNavigationItem follows the
 * controller's NavigationItemChanged event, which the constructor subscribes to and Dispose
 * removes. Validation failures are reported through ShowErrorPopup, either on the map or as a
 * modal dialog.
 */
using System;
using System.Windows;
using Caliburn.Micro;
using System.Windows.Input;
using LogoFX.Infra;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using VelmeVan.Common;
using AntennaAlignment = WmuxDALIntefaces.AntennaAlignment;

namespace VelmeVan.Pages.ViewModels
{
    public class NavigationPageViewModel : ObjectViewModel
    {
        /// <summary>
        /// Page the menu highlights. The constructor sets it to Map; after that only the
        /// controller's event handler changes it.
        /// </summary>
        private NavigationItems _currentNavigationItem;
        private readonly IFtaScreenManager _screenManager;
        #region const string

        private const string NOTIFICATION_NO_CONNECTION_TO_DEVICE = "No connectivity to the equipment";
        private const string NOTIFICATION_SITE_SURVEY_EQUIPMENT_REQUIRED = "Please connect to the site survey radio";
        private const string NOTIFICATION_COMMISSION_EQUIPMENT_REQUIRED = "Please connect to the subscriber radio";
        private const string NOTIFICATION_NO_MAP_AVAILABLE = "Use Project mode to view the Map";
        private const string ERROR_UNREGISTERED_LINK_REQUIRED = "Test must be performed on unregistered HSU only";
        private const string ERROR_DIRECT_CONNECTION_REQUIRED = "Test can be performed on a direct connection only";
        private const string ERROR_HSU_SITE_REQUIRED = "Operation should be carried out on Small Cell site";
        private const string ERROR_CHOOSE_LINK_REQUIRED = "Choose a link to continue";
        private const string ERROR_ANTENNA_ALIGNMENT_IS_REQUIRED = "Antenna Alignment is required";
        private const string ERROR_POIN_TO_POINT_IS_REQUIRED = "Point to Point link is required";
        #endregion

        #region properties
        public IFtaProcessController Controller { get; private set; }
        public IFtaSharedDataService SharedData { get; set; }
        /// <summary>
        /// Chooses where ShowErrorPopup reports: true sends the text to the map's notification
        /// area, false opens a modal dialog.
        /// </summary>
        public bool NotifyOnMap { get; set; }
        public NavigationItems CurrentNavigationItem
        {
            get { return _currentNavigationItem; }
            set
            {
                _currentNavigationItem = value;
                NotifyOfPropertyChange(() => CurrentNavigationItem);
            }
        }
        /// <summary>
        /// True while any test runs or while Preferences is the current page. Every command returns
        /// immediately in that state, so leaving Preferences depends on the controller raising
        /// NavigationItemChanged with another item.
        /// </summary>
        private bool IsInWorkMode
        {
            get { return Controller.IsAnyTestRunning || CurrentNavigationItem == NavigationItems.Preferences; }
        }

        #endregion

        #region Commands

        public ICommand AntennaAlignmentCommand
        {
            get
            {
                return ActionCommand.Do(StartAntennaAlignment);
            }
        }
        public ICommand ShowPreferencesCommand
        {
            get
            {
                return ActionCommand.Do(ShowPreferences);
            }
        }
        public ICommand NavigateToMapCommand
        {
            get
            {
                return ActionCommand.Do(NavigateToMap);
            }
        }
        public ICommand SurveyTestsCommand
        {
            get
            {
                return ActionCommand.Do(StartSurveyTests);
            }
        }
        public ICommand SiteSurveyCommand
        {
            get
            {
                return ActionCommand.Do(ClickSiteSurvey);
            }
        }
        public ICommand InstallAndCommissionCommand
        {
            get
            {
                return ActionCommand.Do(ClickInstallAndCommission);
            }
        }
        public ICommand CommissionCommand
        {
            get
            {
                return ActionCommand.Do(StartCommission);
            }
        }
        #endregion

        #region cTor

        public NavigationPageViewModel()
        {
            Controller = IoC.Get<IDataAccess>().FtaController;
            // Dispose removes this handler so that the controller no longer holds and updates this
            // instance.
            Controller.NavigationItemChanged += ControllerOnNavigationItemClicked;

            SharedData = IoC.Get<IFtaSharedDataService>();

            // Map is the start page. Setting it before _screenManager is assigned only raises a
            // change notification.
            CurrentNavigationItem = NavigationItems.Map;
            _screenManager = SharedData.ScreenManager;
        }

        #endregion

        #region Functions

        private void NavigateToMap()
        {
            if (IsInWorkMode)
                return;

            if (CurrentNavigationItem == NavigationItems.Map)
                return;

            // In manual mode the map is unavailable, so a dialog explains this. Otherwise the
            // controller is asked to return to the start, and the current item changes only when
            // the controller's event reports it.
            if (SharedData.IsManualMode)
            {
                var notification = new FtaMessageBoxViewModel
                {
                    ErrorMessage = NOTIFICATION_NO_MAP_AVAILABLE,
                    IsErrorNotification = true,
                    FeatureName = "MANUAL MODE"
                };

                IoC.Get<IWindowManager>().ShowDialog(notification, null);
            }
            else
            {
                Controller.BackToStartRequest();
            }

        }
        private void StartAntennaAlignment()
        {
            if (IsInWorkMode)
                return;

            if (CurrentNavigationItem == NavigationItems.AntennaAlignment)
                return;

            if (!ValidateCorrectAntennaAlignmentSwitch())
                return;

            // Reached only when every check in ValidateCorrectAntennaAlignmentSwitch has passed.
            _screenManager.ActivateAntennaAlignmentView();
        }
        private void StartSurveyTests()
        {
            if (IsInWorkMode)
                return;

            if (CurrentNavigationItem == NavigationItems.SurveyTests)
                return;

            if (!ValidateCorrectSurveySwitch())
                return;

            // Survey tests and commissioning both open the post-alignment view. They differ only
            // in which validator must pass first.
            _screenManager.ActivatePostAlignmentView();
        }
        private void ClickSiteSurvey()
        {
            if (IsInWorkMode)
                return;

            // Only these two working modes produce a popup; in any other mode the click does
            // nothing.
            switch (SharedData.FtaWorkingMode)
            {
                case FtaModes.SiteSurvey:
                    ShowErrorPopup(NOTIFICATION_SITE_SURVEY_EQUIPMENT_REQUIRED);
                    return;
                case FtaModes.Disconnect:
                    ShowErrorPopup(NOTIFICATION_NO_CONNECTION_TO_DEVICE);
                    return;
            }
        }
        private void ClickInstallAndCommission()
        {
            if (IsInWorkMode)
                return;

            // Same pattern as ClickSiteSurvey, with Commissioning in place of SiteSurvey. Other
            // modes fall through silently.
            switch (SharedData.FtaWorkingMode)
            {
                case FtaModes.Commissioning:
                    ShowErrorPopup(NOTIFICATION_COMMISSION_EQUIPMENT_REQUIRED);
                    break;
                case FtaModes.Disconnect:
                    ShowErrorPopup(NOTIFICATION_NO_CONNECTION_TO_DEVICE);
                    break;
            }
        }
        private void StartCommission()
        {
            if (IsInWorkMode)
                return;

            if (CurrentNavigationItem == NavigationItems.Commission)
                return;

            if (!ValidateCorrectCommissionSwitch())
                return;

            _screenManager.ActivatePostAlignmentView();
        }
        private void ShowPreferences()
        {
            if (IsInWorkMode)
                return;
            // Preferences is not opened here directly. The controller is asked to change the item,
            // and any resulting NavigationItemChanged event sets CurrentNavigationItem, which then
            // makes IsInWorkMode true.
            Controller.IvokeNavigationItemChange(NavigationItems.Preferences);
        }

        /// <summary>
        /// Shared sink for all validation errors. The map variant goes through the screen manager.
        /// The dialog variant is built fresh on each call and shown modally, so it blocks until
        /// dismissed.
        /// </summary>
        private void ShowErrorPopup(string errorText)
        {
            if (NotifyOnMap)
            {
                _screenManager.ShowNotificationOnMap(errorText);
            }
            else
            {
                var notification = new FtaMessageBoxViewModel
                {
                    IsErrorNotification = true,
                    ErrorMessage = errorText,
                    FeatureName = "WinTouch"
                };

                IoC.Get<IWindowManager>().ShowDialog(notification, null);
            }
        }

        private void ControllerOnNavigationItemClicked(NavigationItems item)
        {
            CurrentNavigationItem = item;
        }
        /// <summary>
        /// Checks run in a fixed order and the first failure wins: data layer present, not a
        /// sector, an order chosen unless in manual mode, antenna aligned for a PTP or CPE data
        /// layer, then not an indoors connection. For example, an unaligned antenna on an indoors
        /// connection reports only the alignment error.
        /// </summary>
        private bool ValidateCorrectSurveySwitch() /// different tests on different devices ...
        {
            try
            {
                // Fetched on every call, so the check uses whatever data layer the IoC container
                // returns at that moment.
                IUserDataLayer dataLayer = IoC.Get<IDataAccess>().DataLayer;

                #region negative case ...
                // A missing data layer is only logged: the user sees no popup and the switch is
                // refused.
                if (dataLayer == null)
                {
                    ErrorLogger.AddToLog("Access to NULL data layer from ValidateCorrectCommissionSwitch detected.");
                    return false; ;
                }
                if (dataLayer is ISector)
                {
                    ShowErrorPopup(ERROR_POIN_TO_POINT_IS_REQUIRED);
                    return false;
                }
                // Manual mode skips the order requirement, so a survey can start there without a
                // chosen link.
                if (SharedData.CurrentOrder == null && !SharedData.IsManualMode)
                {
                    ShowErrorPopup(ERROR_CHOOSE_LINK_REQUIRED);
                    return false;
                }

                // A data layer may match neither interface. Then no alignment check applies, and
                // only the connection type is checked next.
                if (dataLayer is IPtpDataLayer)
                {
                    if (((IPtpDataLayer)dataLayer).Cpe.Antenna.AntennaAlignmentState !=
                    AntennaAlignment.DeviceAlignmentStatuses.Aligned)
                    {
                        ShowErrorPopup(ERROR_ANTENNA_ALIGNMENT_IS_REQUIRED);
                        return false;
                    }
                }

                if (dataLayer is ICpeDataLayer)
                {
                    if (((ICpeDataLayer)dataLayer).CpeDirect.Antenna.AntennaAlignmentState !=
                    AntennaAlignment.DeviceAlignmentStatuses.Aligned)
                    {
                        ShowErrorPopup(ERROR_ANTENNA_ALIGNMENT_IS_REQUIRED);
                        return false;
                    }
                }

                if (IoC.Get<IRuntimeSettings>().ConnectionType == GlobalConsts.eConnectionTypes.Indoors)
                {
                    ShowErrorPopup(ERROR_DIRECT_CONNECTION_REQUIRED);
                    return false;
                }
                #endregion
            }
            catch (Exception ex)
            {
                // Any exception, for example from a null Cpe or Antenna reference, is logged and
                // treated as a failed check, with no popup shown.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            return true;
        }
        /// <summary>
        /// Uses the same first-failure ordering as the survey check, with an extra rule that the
        /// local device must be a CPE, checked before the order requirement. Antenna alignment is
        /// not required here.
        /// </summary>
        private bool ValidateCorrectAntennaAlignmentSwitch() /// different tests on different devices ...
        {
            try
            {
                IUserDataLayer dataLayer = IoC.Get<IDataAccess>().DataLayer;

                #region negative case ...
                if (dataLayer == null)
                {
                    ErrorLogger.AddToLog("Access to NULL data layer from ValidateCorrectCommissionSwitch detected.");
                    return false; ;
                }
                if (dataLayer is ISector)
                {
                    ShowErrorPopup(ERROR_POIN_TO_POINT_IS_REQUIRED);
                    return false;
                }
                // The is-test also fails when LocalDevice is null, so a missing local device gives
                // the same site error.
                if (!(dataLayer.LocalDevice is ICpe))
                {
                    ShowErrorPopup(ERROR_HSU_SITE_REQUIRED);
                    return false;
                }
                if (SharedData.CurrentOrder == null && !SharedData.IsManualMode)
                {
                    ShowErrorPopup(ERROR_CHOOSE_LINK_REQUIRED);
                    return false;
                }
                if (IoC.Get<IRuntimeSettings>().ConnectionType == GlobalConsts.eConnectionTypes.Indoors)
                {
                    ShowErrorPopup(ERROR_DIRECT_CONNECTION_REQUIRED);
                    return false;
                }
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            return true;
        }
        /// <summary>
        /// The strictest of the three checks. After the sector and CPE rules and the order
        /// requirement, it demands an aligned antenna and an unregistered link, and then a
        /// non-indoors connection.
        /// </summary>
        private bool ValidateCorrectCommissionSwitch() /// different tests on different devices ...
        {
            try
            {
                IUserDataLayer dataLayer = IoC.Get<IDataAccess>().DataLayer;

                #region negative case ...
                if (dataLayer == null)
                {
                    ErrorLogger.AddToLog("Access to NULL data layer from ValidateCorrectCommissionSwitch detected.");
                    return false; ;
                }
                if (dataLayer is ISector)
                {
                    ShowErrorPopup(ERROR_POIN_TO_POINT_IS_REQUIRED);
                    return false;
                }
                // The cast result is kept so that the later alignment and link-state checks read
                // the same device object.
                ICpe hsu = dataLayer.LocalDevice as ICpe;
                if (hsu == null)
                {
                    ShowErrorPopup(ERROR_HSU_SITE_REQUIRED);
                    return false;
                }
                if (SharedData.CurrentOrder == null && !SharedData.IsManualMode)
                {
                    ShowErrorPopup(ERROR_CHOOSE_LINK_REQUIRED);
                    return false;
                }
                if (hsu.Antenna.AntennaAlignmentState !=
                 AntennaAlignment.DeviceAlignmentStatuses.Aligned)
                {
                    ShowErrorPopup(ERROR_ANTENNA_ALIGNMENT_IS_REQUIRED);
                    return false;
                }
                // Commissioning is allowed only on a link that is still unregistered; any other
                // link state blocks it.
                if (hsu.LinkState != BLConsts.eCpeStates.Unregistered)
                {
                    ShowErrorPopup(ERROR_UNREGISTERED_LINK_REQUIRED);
                    return false;
                }
                if (IoC.Get<IRuntimeSettings>().ConnectionType == GlobalConsts.eConnectionTypes.Indoors)
                {
                    ShowErrorPopup(ERROR_DIRECT_CONNECTION_REQUIRED);
                    return false;
                }
                #endregion
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
            return true;
        }
        #endregion

        #region Disposable

        /// <summary>
        /// Unsubscribing releases the controller's reference to this view model's handler.
        /// </summary>
        public override void Dispose()
        {
            Controller.NavigationItemChanged -= ControllerOnNavigationItemClicked;
        }
        #endregion
    }
}
