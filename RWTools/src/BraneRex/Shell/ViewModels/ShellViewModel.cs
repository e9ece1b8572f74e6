/*
 * ShellViewModel is the shell window's conductor and also serves ToolsActService.Iface, so feature
 * requests reach it two ways: from runtime ApiParams when it is activated, and from the Thrift
 * server it starts on SERVER_PORT. ShowApplication moves each request onto the UI thread and maps
 * the feature string to an enum. It then does one of three things: starts a background manager
 * (scheduled backup, periodic logging, KPI), opens a KPI CSV file in perfmon, or opens a SWU, bulk
 * backup, preferences or restore window, for some of these after a device credentials dialog.
 * Manager completion events and window close handlers end in ShutDownApp, which stops the Thrift
 * server before shutting down the WPF application; the restore path kills the process instead.
 * _deviceCredentials is filled by the credentials dialog and later copied onto the device list, so
 * the dialog has to succeed before devices are prepared.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Windows;
using System.Windows.Threading;

using Caliburn.Micro;
using LogoFX.Infra;

using Thrift;
using Thrift.Protocol;
using Thrift.Server;
using Thrift.Transport;

using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxCommonCS.Modules.Classes;

using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxDALIntefaces.Interfaces.SwuAPI;
using WmuxDALIntefaces.RW_Tools;

using BraveRo.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels.ConfigurationRestore;
using BraveRo.Helpers;

using NmsToolsComm;
using NmsToolsComm.Thrift;

using MethodInvoker = System.Windows.Forms.MethodInvoker;
using DevicesAccess = NmsToolsComm.Thrift.DevicesAccess;

using BraneRex.Dialogs.ViewModels;
using BraneRex.Helpers;
using RW_Tools.Helpers;
using RW_Tools.Dialogs.ViewModels;

namespace BraneRex.Shell.ViewModels
{
      #region class ShellViewModel
      /// <summary>
      /// ShellViewModel
      /// </summary>
      public class ShellViewModel: Conductor<IScreen>, ToolsActService.Iface
      {
            #region members
            /// <summary>
            /// Port passed to ToolsActServer.Start in OnActivate; Thrift clients send feature
            /// requests here.
            /// </summary>
            internal const int SERVER_PORT = 9014;

            /// <summary>
            /// Running Thrift server; null before OnActivate and again after StopTcpService, which
            /// makes repeated stops harmless.
            /// </summary>
            private TServer _server;
            /// <summary>
            /// Each manager is kept so that its OnTaskFinished handler can be detached and Cleanup
            /// called before it is replaced or when it finishes.
            /// </summary>
            private IScheduledBackupManager _backupManager;
            private IKpiManager _kpiManager;
            private IPeriodicLoggerManager _periodicLogger;

            /// <summary>
            /// Set only when the credentials dialog returns true; UpdateDeviceCredentialData copies
            /// these values onto every requested device.
            /// </summary>
            private DeviceCredentialParams _deviceCredentials;

            private const string PLEASE_REINSTALL_APP = "Could not load DB file. Please reinstall the application.";
            private const string PLEASE_REOPEN_APP    = "Could not connect to DB. Please reopen the application.";

            private const string MANAGEMENT_TOOLS_NAME = "Management Tools";

            #endregion members

            /// <summary>
            /// Failures in InitVersion are only logged, so the shell is still built; AppVersion and
            /// Build then stay null and the About text shows them empty.
            /// </summary>
            public ShellViewModel()
            {
                  MainTitleString = MANAGEMENT_TOOLS_NAME;
                  GlobalMethods.CreateUserCompanyRegistry( GlobalConsts.WmuxCompany, "ToolsManager" );

                  try
                  {
                        InitVersion();
                  }
                  catch ( Exception ex )
                  {
                        ErrorLogger.addToLog( ex.Message, ex.StackTrace );
                  }
            }

            #region UI Data members
            public string Build { get; private set; }
            public string AppVersion { get; private set; }
            public string MainTitleString { get; private set; }
            #endregion UI Data members

            /// <summary>
            /// Windows and provider opened by ShowApplication; their close or finish events are
            /// wired back to handlers in this class.
            /// </summary>
            private IBulkBackup _bulkBackupViewModel;
            private ISwuMainWindow _swuViewModel;
            private PreferencesScreenViewModel _preferencesViewModel;
            private IRestoreProvider _restoreProvider;

            #region Commands
            #region Close window command

            public System.Windows.Input.ICommand CancelCommand
            {
                  // A new command is returned on each read; it goes through CloseApplication,
                  // which refuses to exit while a SWU window is open.
                  get { return ActionCommand.Do( CloseApplication ); }
            }

            #endregion Close window command

            #region About button

            public System.Windows.Input.ICommand AboutCommand
            {
                  get 
                  {
                        // The text is built when the property is read. For example, AppVersion
                        // "3.2.05" and Build "17" give "Management Tools\n Version: 3.2.05 (Build
                        // 17)".
                        string msg = string.Format( "{0}\n Version: {1} (Build {2})",
                                                    MainTitleString,
                                                    AppVersion,
                                                    Build);
                        
                        return ActionCommand.Do(() =>
                                                {
                                                      MessageBoxViewModel.Show( msg,
                                                                                MainTitleString,
                                                                                MessageBoxButton.OK,
                                                                                MessageBoxImage.None );
                                                });
                  }
            }

            #endregion About button

            #region Preferences button

            public System.Windows.Input.ICommand PreferencesCommand
            {
                  get 
                  {
                        return ActionCommand.Do(() =>
                                                {
                                                      bool isNewOne;
                                                      // isNewOne is discarded, and unlike the PREFERENCES
                                                      // feature path no OnClose handler is attached, so
                                                      // closing a window opened from here does not call
                                                      // ShutDownApp through this class.
                                                      IoC.Get<IWindowFactory>().CreateOrShowWindow<PreferencesScreenViewModel>( null, out isNewOne );
                                                });
                  }
            }

            #endregion Preferences button

            #endregion Commands

            #region private methods

            #region Init

            /// <summary>
            /// Feature strings whose launch parameters are built by AppInitHelperV2. Any other
            /// string besides "backup" and "periodicBackup" leaves starterParams null in
            /// OnActivate, and ShowApplication then returns without doing anything.
            /// </summary>
            private bool FeatureSupportedByNmsTools( string featureName )
            {
                  return featureName == "bulkBackup"
                         || featureName == "swu"
                         || featureName == "restore";
            }

            /// <summary>
            /// Runs when the conductor activates. A launch feature from ApiParams is handled before
            /// the Thrift server starts. When there are no ApiParams, no feature starts and the app
            /// only waits for Thrift calls.
            /// </summary>
            protected override void OnActivate()
            {
                  this.DisplayName = "";

                  //This is executed on showing the window
                  ApiParams startParams = IoC.Get<IRuntimeSettingsSnmpc>().ApiParams;

                  StarterParams starterParams = null;
                  if ( startParams != null )
                  {
                        // Create starter params
                        if ( startParams.Feature.Equals( "backup" )  ||
                             startParams.Feature.Equals( "periodicBackup" ) )
                        {
                              starterParams = new StarterParams( startParams.Version, startParams.Feature);
                        }else if( FeatureSupportedByNmsTools( startParams.Feature))
                        {
                              // If building parameters fails, the app shuts down and returns
                              // early, so the Thrift server is never started for that launch.
                              if (!AppInitHelperV2.CreateStarterParams(startParams, out starterParams))
                              {
                                    ErrorLogger.addToLog( "failed to create parameters for app", "OnStartup", LogLevel.ERROR );
                                    System.Windows.Application.Current.Shutdown();
                                    return;
                              }
                        }

                        // starterParams may still be null here for an unsupported feature;
                        // ShowApplication treats that as a no-op.
                        ShowApplication( starterParams );
                  }
                  // Start Thread for SNMPc application (ToolsActServer: the server on its own thread)
                  _server = ToolsActServer.Start(this, SERVER_PORT);
            }

            /// <summary>
            /// Returns true when credentials are not required or the user confirmed the dialog, and
            /// false when the user cancelled. On success it stores the credentials and copies their
            /// SNMP version into SwuSnmpVersion for the SWU tools.
            /// </summary>
            private bool UpdateDeviceCredentialsFromUserIfNeed()
            {
                  var rwuiSettings = IoC.Get<IRuntimeSettingsSnmpc>();
                  if ( rwuiSettings.UseDeviceCredentials )
                  {
                        var credentialsDialogVm = new DeviceCredentialsViewModel();
                        var dialogResult = IoC.Get<IWindowManager>().ShowDialog(credentialsDialogVm);
                        // ShowDialog returns bool?; both null and false count as a cancel, which
                        // makes callers run CloseApplication.
                        if( dialogResult.HasValue && dialogResult.Value )
                        {
                              _deviceCredentials = credentialsDialogVm.CredendialParams;
                              rwuiSettings.SwuSnmpVersion = _deviceCredentials.LoginSnmpVersion;
                              return true;
                        }

                        return false;
                  }
                  
                  return true;
            }
            #endregion Init

            #region Close window

            #region CancelCommand
            /// <summary>
            /// Exit is blocked while either SWU window registered under the "SWU" key is open; the
            /// user sees a message instead. When a credentials dialog is cancelled before any SWU
            /// window exists, this goes straight to ShutDownApp.
            /// </summary>
            private void CloseApplication()
            {
                  if (IoC.Get<IWindowFactory>().IsWindowOpened<IWFHostScreenViewModel>(null, "SWU")
                      || IoC.Get<IWindowFactory>().IsWindowOpened<ISwuMainWindow>(null, "SWU"))
                  {
                        MessageBoxViewModel.Show( GlobalResource.frmMDIMsg_CloseSWUwindow
                             , MainTitleString
                             , MessageBoxButton.OK,
                             MessageBoxImage.Asterisk );
                  }
                  else
                  {
                        ShutDownApp();
                  }
            }
            #endregion CancelCommand

            /// <summary>
            /// Exceptions from stopping the server are only traced, so that the shutdown that
            /// follows in ShutDownApp still runs.
            /// </summary>
            public void StopTcpService()
            {
                  try
                  {
                        if ( _server != null )
                        {
                              _server.Stop();
                              _server = null;
                        }
                  }
                  catch ( Exception ex )
                  {
                        Trace.WriteLine( ex.Message );
                  }
            }

            #endregion Close window

            #region initialize version

            private void InitVersion()
            {
                  string[] version = Assembly.GetExecutingAssembly().GetName().Version.ToString().Split( '.' );
                  if ( version.Length == 4 )
                  {
                        if ( version[2].Length == 1 )
                        {
                              version[2] = "0" + version[2];
                        }
                        AppVersion = string.Format( "{0}.{1}.{2}", version[0], version[1], version[2] );
                        Build = version[3];
                  }
            }

            #endregion initialize version

            #endregion private methods

            #region ToolsActService.Iface members

            /// <summary>
            /// Entry point for both OnActivate and remote Thrift calls. A null request is ignored.
            /// A call arriving off the UI thread is re-posted to the UI thread and the current call
            /// returns. Any exception thrown while handling the feature is logged and shuts the
            /// application down.
            /// </summary>
            public void ShowApplication( StarterParams starterParams )
            {
                  if( starterParams == null )
                  {
                        return;
                  }

                  if( !Application.Current.Dispatcher.CheckAccess() )
                  {
                        Dispatch.OnUiThread( () =>
                                             ShowApplication( starterParams ) );
                        return;
                  }

                  try
                  {
                        var rwuiSettings = IoC.Get<IRuntimeSettingsSnmpc>();

                        // GetFeature turns the feature string into an eSNMPcFeatures value;
                        // strings it does not map end up in the default branch.
                        switch( WmuxCommonCS.GlobalMethods.GetFeature( starterParams.Feature ) )
                        {
                              #region Scheduled logs backup
                              case GlobalConsts.eSNMPcFeatures.BACKUP_LOG:

                                    // A running backup manager is detached before Cleanup, so that
                                    // its finish event cannot shut down the app after a new
                                    // manager has started.
                                    if ( _backupManager != null )
                                    {
                                          _backupManager.OnTaskFinished -= this.BackupManagerOnTaskFinished;
                                          _backupManager.Cleanup();
                                          _backupManager = null;
                                    }
                                    // When the new manager raises OnTaskFinished,
                                    // BackupManagerOnTaskFinished cleans it up and ends the
                                    // application.
                                    _backupManager = IoC.Get<IToolAccess>().ScheduledBackupManager;
                                    _backupManager.OnTaskFinished += this.BackupManagerOnTaskFinished;
                                    _backupManager.StartProcess();
                                    SysLogger.Log("Start logging process", GlobalConsts.SysLogLevel.INFORMATIONAL, GlobalConsts.SysLogFacility.LOCAL_USE_1 );
                                    break;
                              #endregion Scheduled logs backup

                              #region Periodic logging (the scheduled run)
                              case GlobalConsts.eSNMPcFeatures.PERIODIC_LOGGING:
                                    // The old logger is detached and cleaned up; the field is
                                    // overwritten on the next line, so there is no separate null
                                    // assignment.
                                    if ( _periodicLogger != null )
                                    {
                                          _periodicLogger.OnTaskFinished -= this.PeriodicLoggerOnTaskFinished;
                                          _periodicLogger.Cleanup();
                                    }
                                    _periodicLogger = IoC.Get<IToolAccess>().PeriodicLogger;
                                    _periodicLogger.OnTaskFinished += this.PeriodicLoggerOnTaskFinished;
                                    _periodicLogger.StartLoggingProcess();
                                    break;
                              #endregion Periodic logging

                              #region KPIs
                              // No finish handler is attached to the KPI manager, so starting it
                              // does not schedule a shutdown the way the backup and logging
                              // features do.
                              case GlobalConsts.eSNMPcFeatures.KPIS:
                                    if ( _kpiManager != null)
                                    {
                                          _kpiManager.Cleanup();
                                          _kpiManager = null;
                                    }
                                    _kpiManager = IoC.Get<IToolAccess>().KpiManager;
                                    _kpiManager.StartKpiProcess();

                                    break;
                              #endregion KPIs

                              #region KPI Daily report
                              case GlobalConsts.eSNMPcFeatures.KPI_DAILY:
                                    // Only the first device is used. An empty list throws
                                    // ArgumentOutOfRangeException and a null list throws
                                    // NullReferenceException; both are caught below and shut the
                                    // app down.
                                    var ip = starterParams.DevicesAccessList[0].Ip;
                                    if ( !IsPlainFileNamePart( ip ) )
                                    {
                                          ErrorLogger.addToLog( "Invalid device address", "Open file on pref monitor" );
                                          break;
                                    }
                                    var path = rwuiSettings.KpiSettings.PathOutputFolder + "\\" + ip + "\\" + ip + "_day.csv";
                                    CheckIsExistFile( path );
                                    break;
                              #endregion KPI Daily report

                              #region KPI Monthly report
                              case GlobalConsts.eSNMPcFeatures.KPI_MONTHLY:
                                    // ip and path are the variables declared in the KPI_DAILY
                                    // case, because all switch cases share one scope.
                                    ip = starterParams.DevicesAccessList[0].Ip;
                                    if ( !IsPlainFileNamePart( ip ) )
                                    {
                                          ErrorLogger.addToLog( "Invalid device address", "Open file on pref monitor" );
                                          break;
                                    }
                                    path = rwuiSettings.KpiSettings.PathOutputFolder + "\\" + ip + "\\" + ip + "_month.csv";
                                    CheckIsExistFile( path );
                                    break;
                              #endregion KPI Monthly report

                              #region KPI Yearly report
                              case GlobalConsts.eSNMPcFeatures.KPI_YEARLY:
                                    ip = starterParams.DevicesAccessList[0].Ip;
                                    if ( !IsPlainFileNamePart( ip ) )
                                    {
                                          ErrorLogger.addToLog( "Invalid device address", "Open file on pref monitor" );
                                          break;
                                    }
                                    path = rwuiSettings.KpiSettings.PathOutputFolder + "\\" + ip + "\\" + ip + "_year.csv";
                                    CheckIsExistFile( path );
                                    break;
                              #endregion KPI Yearly report

                              #region KPI Daily AGGREGATION
                              case GlobalConsts.eSNMPcFeatures.AGG_DAILY:
                                    // Aggregate reports do not depend on the device list, so no IP
                                    // is read or checked.
                                    path = rwuiSettings.KpiSettings.PathOutputFolder + "\\aggregate\\aggregate_day.csv";
                                    CheckIsExistFile( path );
                                    break;
                              #endregion KPI Daily AGGREGATION

                              #region KPI Monthly AGGREGATION
                              case GlobalConsts.eSNMPcFeatures.AGG_MONTHLY:
                                    path = rwuiSettings.KpiSettings.PathOutputFolder + "\\aggregate\\aggregate_month.csv";
                                    CheckIsExistFile( path );
                                    break;
                              #endregion KPI Monthly AGGREGATION

                              #region KPI Yearly AGGREGATION
                              case GlobalConsts.eSNMPcFeatures.AGG_YEARLY:
                                    path = rwuiSettings.KpiSettings.PathOutputFolder + "\\aggregate\\aggregate_year.csv";
                                    CheckIsExistFile( path );
                                    break;
                              #endregion KPI Yearly AGGREGATION

                              #region Software upgrade

                              case GlobalConsts.eSNMPcFeatures.SWU:
                                    // The provider is given the configured SWU package path when
                                    // one is set, and otherwise the default SNMPc package path,
                                    // before the SWU window is opened.
                                    IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>().SwuPackagePath =
                                    !string.IsNullOrEmpty( IoC.Get<ISwuSettings>().SwuPackagePath ) ? IoC.Get<ISwuSettings>().SwuPackagePath :
                                                  IoC.Get<ISwuStandAloneProvider>().SwuSourceHelper.GetDefaultPackagePath(GlobalConsts.eProjectType.SNMPc);


                                    // The credentials dialog and window creation run through the
                                    // UI dispatcher. If the user cancels, CloseApplication runs,
                                    // and because no SWU window is open yet it shuts the app down.
                                    Dispatch.BeginOnUiThread( () =>
                                                              {
                                                                    if( UpdateDeviceCredentialsFromUserIfNeed() )
                                                                    {
                                                                          bool isNewOne;

                                                                          _swuViewModel =
                                                                                IoC.Get<IWindowFactory>().CreateOrShowWindow<ISwuMainWindow>( null, out isNewOne, "SWU" );
                                                                          // Devices are loaded only into a newly created
                                                                          // window, so an existing SWU window keeps its
                                                                          // current device list.
                                                                          if( isNewOne )
                                                                          {
                                                                                _swuViewModel.Provider.InitDevicesForSwu( PrepareDevicesForSwu( starterParams ) );
                                                                          }
                                                                          // Closing the SWU window ends the application
                                                                          // through CloseWindowHadlder.
                                                                          _swuViewModel.OnClose += this.CloseWindowHadlder;
                                                                    }
                                                                    else
                                                                    {
                                                                          CloseApplication();
                                                                    }
                                                              } );

                                    break;

                              #endregion Software upgrade

                              #region BulkBackup
                              case GlobalConsts.eSNMPcFeatures.BULK_BACKUP:
                                    // Same flow as SWU, using the "BulkBackup" window key and
                                    // without setting a package path.
                                    Dispatch.BeginOnUiThread( () =>
                                                              {
                                                                    if (UpdateDeviceCredentialsFromUserIfNeed())
                                                                    {
                                                                          bool isNewOne;

                                                                          _bulkBackupViewModel =
                                                                                IoC.Get<IWindowFactory>().
                                                                                    CreateOrShowWindow<IBulkBackup>(null, out isNewOne, "BulkBackup");
                                                                          if (isNewOne)
                                                                          {
                                                                                _bulkBackupViewModel.Provider.InitDevicesForSwu(PrepareDevicesForSwu(starterParams));
                                                                          }
                                                                          _bulkBackupViewModel.OnClose += this.CloseWindowHadlder;
                                                                    }
                                                                    else
                                                                    {
                                                                          CloseApplication();
                                                                    }
                                                              });
                                    break;
                              #endregion BulkBackup

                              #region Preferences
                              case GlobalConsts.eSNMPcFeatures.PREFERENCES:

                                    // The previous window's handler is removed, so only the newest
                                    // preferences window's close event ends the app.
                                    if ( _preferencesViewModel != null )
                                    {
                                          _preferencesViewModel.OnClose -= this.PreferencesViewCloseHandler;
                                          _preferencesViewModel = null;
                                    }
                                    bool isNewOnePrefViewModel;
                                    _preferencesViewModel = IoC.Get<IWindowFactory>().CreateOrShowWindow<PreferencesScreenViewModel>( null, out isNewOnePrefViewModel );
                                    _preferencesViewModel.OnClose += PreferencesViewCloseHandler;
                                    break;
                              #endregion Preferences

                              #region Restore all tab
                              case GlobalConsts.eSNMPcFeatures.SHOW_RESTORE_ALL_TAB:

                                    // The restore provider is obtained from the singleton service
                                    // factory, and no window is opened here; the dialog appears
                                    // only when device loading finishes.
                                    Dispatch.BeginOnUiThread( () =>
                                                              {
                                                                    if (UpdateDeviceCredentialsFromUserIfNeed())
                                                                    {
                                                                          _restoreProvider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().
                                                                              Service<IRestoreProvider>();
                                                                          // The handler is attached before InitDevicesForSwu,
                                                                          // so a finish event raised while loading cannot be
                                                                          // missed.
                                                                          _restoreProvider.DevicesLoadingFinished += this.ShowRestoreDialog;
                                                                          _restoreProvider.InitDevicesForSwu( PrepareDevicesForSwu( starterParams ) );
                                                                    }
                                                                    else
                                                                    {
                                                                          CloseApplication();
                                                                    }
                                                              } );
                                    break;
                              #endregion Restore all tab

                              default:
                                    // An unknown feature is only logged; the application keeps
                                    // running and waits for further requests.
                                    ErrorLogger.addToLog( string.Format( "Unknown Feature Name passed ({0}).", starterParams.Feature ), "ShowApplication", LogLevel.ERROR );
                                    break;
                        }
                  }
                  catch ( Exception ex )
                  {
                        // Any failure while dispatching a feature ends the application after
                        // logging.
                        ErrorLogger.addToLog( ex.Message, ex.StackTrace );
                        ShutDownApp();
                  }
            }

            /// <summary>
            /// Runs when the restore provider finishes loading devices. If the list is missing or
            /// empty, or the first device is not valid, the user sees a credentials message and the
            /// process is killed. Otherwise a restore dialog is built for the first device only.
            /// </summary>
            private void ShowRestoreDialog()
            {
                  if ( _restoreProvider.DevicesForSwu == null || _restoreProvider.DevicesForSwu.Count == 0 || !_restoreProvider.DevicesForSwu[0].IsValid )
                  {
                        MessageBoxViewModel.Show("Failed to communicate with device." + Environment.NewLine + "Please ensure your insert right credentials.",
                                                  MainTitleString,
                                                  MessageBoxButton.OK,
                                                  MessageBoxImage.Hand);
                        ShutDownAppByKillProcess();
                  }
                  GlobalMethods.Log("ShowRestoreDialog : After shutdown", false );

                  RestoreViewModelBase dlg = RestoreViewModelHelper.GetRestoreViewModel( _restoreProvider.DevicesForSwu[0], false, true );
                  if (dlg != null)
                  {
                        // Any dialog result, true or false, kills the process; only a null result
                        // leaves the application running.
                        bool? result = IoC.Get<IWindowManager>().ShowDialog( dlg );
                        if ( result.HasValue )
                        {
                              ShutDownAppByKillProcess();
                        }
                  }
            }

            /// <summary>
            /// Shared close handler for the SWU and bulk backup windows.
            /// </summary>
            private void CloseWindowHadlder()
            {
                  ShutDownApp();
            }

            /// <summary>
            /// Removes its own subscription and clears the field before shutting down.
            /// </summary>
            private void PreferencesViewCloseHandler()
            {
                  if ( _preferencesViewModel != null )
                  {
                        _preferencesViewModel.OnClose -= this.PreferencesViewCloseHandler;
                        _preferencesViewModel = null;
                  }
                  ShutDownApp();
            }

            /// <summary>
            /// When device credentials are in use, the dialog's credentials first overwrite every
            /// entry of the request's device list (changing starterParams itself). Each entry is
            /// then converted into an IpCommunityPair, with the auth, privacy and SNMP mode strings
            /// mapped through GlobalMethods.
            /// </summary>
            private List<IpCommunityPair> PrepareDevicesForSwu( StarterParams starterParams )
            {
                  var rwuiSettings = IoC.Get<IRuntimeSettingsSnmpc>();
                  if ( rwuiSettings.UseDeviceCredentials )
                  {
                        UpdateDeviceCredentialData(starterParams.DevicesAccessList);
                  }

                  return starterParams.DevicesAccessList.Select((device) =>
                                                                new IpCommunityPair(
                                                                                    device.Ip,
                                                                                    device.WriteCommunity,
                                                                                    device.AuthUsername,
                                                                                    device.AuthPassword,
                                                                                    GlobalMethods.GetAuthMode( device.AuthType ),
                                                                                    GlobalMethods.GetPrivacyMode( device.EncryptType ),
                                                                                    GlobalMethods.GetSnmpMode( device.Protocol ) )).ToList();
            }

            /// <summary>
            /// A null or empty list is a no-op. Every entry gets the same community, protocol, auth
            /// and privacy values taken from _deviceCredentials.
            /// </summary>
            private void UpdateDeviceCredentialData(List<DevicesAccess> starterParamsDevicesAccessList)
            {
                  if (starterParamsDevicesAccessList != null && starterParamsDevicesAccessList.Count > 0)
                  {
                        starterParamsDevicesAccessList.ForEach((item) =>
                        {
                              item.WriteCommunity = _deviceCredentials.ReadWriteCommunity;
                              item.Protocol = SnmpModeToModeString(_deviceCredentials.LoginSnmpVersion);
                              item.AuthType = _deviceCredentials.AuthenticationMode.ToString();
                              item.AuthUsername = _deviceCredentials.SnmpUserName;
                              item.AuthPassword = _deviceCredentials.SnmpPassword;
                              item.EncryptType = _deviceCredentials.PrivacyMode.ToString();
                        });
                  }
            }

            /// <summary>
            /// V1 maps to "snmpv1" and V3 to "snmpv3"; every other mode yields an empty string,
            /// which is then passed on to GetSnmpMode.
            /// </summary>
            private string SnmpModeToModeString(GlobalConsts.SnmpMode modeValue)
            {
                  switch(modeValue)
                  {
                        case GlobalConsts.SnmpMode.V1:
                              return "snmpv1";
                        case GlobalConsts.SnmpMode.V3:
                              return "snmpv3";
                  }

                  return string.Empty;
            }

            private static bool IsPlainFileNamePart( string name )
            {
                  return !string.IsNullOrEmpty( name )
                         && name.IndexOfAny( Path.GetInvalidFileNameChars() ) < 0
                         && name.Trim( '.', ' ' ).Length > 0;
            }

            /// <summary>
            /// The path is wrapped in quotes so folders containing spaces reach perfmon as one
            /// argument. A missing file is logged and reported to the user, and the application
            /// keeps running.
            /// </summary>
            private void CheckIsExistFile( string path )
            {
                  if (File.Exists( path ) )
                  {
                        string arguments = "/sys /open \"" + path + "\"";
                        OpenPrefMon( arguments );
                  }
                  else
                  {
                        ErrorLogger.addToLog("File not exist", "Open file on pref monitor");
                        MessageBoxViewModel.Show("The data is not exist." + Environment.NewLine + "Please ensure your device is legal",
                                                 MainTitleString,
                                                 MessageBoxButton.OK,
                                                 MessageBoxImage.None );
                  }
            }

            /// <summary>
            /// Process.Start may return null; Close only releases this component's handle and
            /// leaves perfmon running.
            /// </summary>
            private void OpenPrefMon( string arguments )
            {
                  ProcessStartInfo startInfo = new ProcessStartInfo("perfmon.exe", arguments);
                  Process cmd = System.Diagnostics.Process.Start(startInfo);
                  if ( cmd != null )
                  {
                        cmd.Close();
                  }
            }

            /// <summary>
            /// Logs completion, detaches and cleans up the manager, then ends the application.
            /// </summary>
            private void BackupManagerOnTaskFinished()
            {
                  SysLogger.Log("Finished logging process", GlobalConsts.SysLogLevel.INFORMATIONAL, GlobalConsts.SysLogFacility.LOCAL_USE_1 );
                  if ( _backupManager != null )
                  {
                        _backupManager.OnTaskFinished -= this.BackupManagerOnTaskFinished;
                        _backupManager.Cleanup();
                        _backupManager = null;
                  }
                  ShutDownApp();
            }

            /// <summary>
            /// Same cleanup order as the backup manager, without the syslog entry.
            /// </summary>
            private void PeriodicLoggerOnTaskFinished()
            {
                  if ( _periodicLogger != null )
                  {
                        _periodicLogger.OnTaskFinished -= this.PeriodicLoggerOnTaskFinished;
                        _periodicLogger.Cleanup();
                        _periodicLogger = null;
                  }
                  ShutDownApp();
            }

            /// <summary>
            /// The Thrift server is stopped first so that no new requests arrive while the WPF
            /// application shuts down.
            /// </summary>
            private void ShutDownApp()
            {
                  StopTcpService();
                  System.Windows.Application.Current.Shutdown();
            }

            /// <summary>
            /// Stops the server and then ends the process immediately, skipping the normal WPF
            /// application shutdown.
            /// </summary>
            private void ShutDownAppByKillProcess()
            {
                  StopTcpService();
                  Process.GetCurrentProcess().Kill();
            }
            #endregion ToolsActService.Iface members
      }

      #endregion class ShellViewModel
}
