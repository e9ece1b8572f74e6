/*
 * Callbacks that a state machine owner receives as the field application enters each stage: login,
 * project code entry, viewer, order selection and its recreation, order processing, manual mode,
 * return to the task table, and stop. A NavigationItems enum lists the application's views.
 */
namespace WmuxDALIntefaces.Fta
{
  public interface IFtaStateMachineOwner
  {
    void OnUserAppLogInActive();
    void OnProjectCodeInputActive();
    void OnApplicationStopped();
    void OnViewerModeActive();
    void OnOrdersSelectionActive();
    void OnOrderProcessingStarted();
    void OnManualModeActive();
    void OnBackToTaskTableActive();
    void OnOrdersSelectionRecreation();
  }
  /// <summary>
  /// Each value is assigned explicitly from 0 to 20, so any stored or mapped number keeps its
  /// meaning even if members are reordered.
  /// </summary>
  public enum NavigationItems
  {
    Map = 0,
    SurveyView = 1,
    InstallView = 2,
    SiteSurvey = 3,
    AntennaAlignment = 4,
    AntennaAlignmentCommission = 5,
    SurveyTests = 6,
    InstallAndCommission = 7,
    Commission = 8,
    Results = 9,
    Configuration = 10,
    DataHandler = 11,
    Alignment = 12,
    PostAlignment = 13,
    Preferences = 14,
    Surveyor = 15,
    Survey = 16,
    Installer = 17,
    AntennaConfigurationAndAlignment = 18,
    ListOfWorkingOrders = 19,
    ListOfWorkingOrdersInMap = 20,
  }
}
