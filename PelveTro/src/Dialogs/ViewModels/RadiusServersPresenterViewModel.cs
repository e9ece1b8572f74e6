/*
 * Shows a device's RADIUS servers of one type and offers commands to edit, clear and test each
 * server. AddServers replaces the list and marks every server as untested. The connectivity test
 * writes MIB attributes on the base station and sends them; on success it starts a RADIUS config
 * monitor and mirrors the data-layer server's RadiusServerConnectivity into the matching entry of
 * Servers until a settled status arrives. TestInProcess is raised while a test runs and disables
 * all three commands. IsConfigError condenses the servers' statuses into an error flag and a
 * message.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using LogoFX.ViewModels;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon;
using BraveRo.Dialogs.ViewModels;


namespace PelveTro.Dialogs.ViewModels
{
    public class RadiusServersPresenterViewModel : ObjectViewModel
    {
        #region Private Members

        /// <summary>
        /// Messages chosen by IsConfigError: the first when no server has been tested at all, the
        /// second when some server was tested and none was verified.
        /// </summary>
        private const string SERVER_NOT_TESTED = "Server connectivity test required.";
        private const string NO_SERVER_DETECTED = "No available server is detected."; 

        private readonly IDevice _device;
        private bool _testInProcess;
        /// <summary>
        /// One slot per server, indexed by server Index minus 1; set from the edit dialog's
        /// IsTestRequired and cleared when a connectivity test finishes.
        /// </summary>
        private bool[] _serverChanged;
        private string _radiusServerError;
        private bool _isErrorOnServerConfig;
        private string _testedServerIp;
        /// <summary>
        /// Connectivity notifications received during the current test; reset to 0 when monitoring
        /// starts.
        /// </summary>
        private int _samples = 0;
        private RadiusServerType _radiusType;
        private List<IRadiusServer> _raduisServersDataLayer;
        private string _title;
        #endregion Private Members

        #region Properties

        public ObservableCollection<IRadiusServer> Servers { get; private set; }

        public bool TestInProcess
        {
            get { return _testInProcess; }
            set
            {
                _testInProcess = value;
                NotifyOfPropertyChange(() => TestInProcess);
            }
        }

        public string Title
        {
            get { return _title; }
            private set
            {
                _title = value;
                NotifyOfPropertyChange(() => Title);
            }
        }

        public IDevice Device
        {
            get { return _device; }
        }

        public string RadiusServerError
        {
            get
            {
                return _radiusServerError;
            }
            set
            {
                _radiusServerError = value;
                NotifyOfPropertyChange(() => RadiusServerError);
            }
        }

        public string TestedServerIp
        {
            get { return _testedServerIp;}
            private set 
            { 
                _testedServerIp = value;
                NotifyOfPropertyChange(() => TestedServerIp);
            }
        }

        /// <summary>
        /// Becomes true when a clear is executed through ClearServerCommand.
        /// </summary>
        public bool IsClearServerCalled { get; set; }

        /// <summary>
        /// Each getter builds a new command; RequeryOnPropertyChanged re-evaluates its enabled
        /// state whenever this view model raises a property change, such as TestInProcess. Editing
        /// is blocked only while a test runs.
        /// </summary>
        public ICommand EditServerCommand
        {
            get
            {
                return ActionCommand<IRadiusServer>.When(a => !TestInProcess)
                                                   .Do(EditRadiusServerDialog)
                                                   .RequeryOnPropertyChanged(this);
            }
        }

        public ICommand ClearServerCommand
        {
            get
            {
                return ActionCommand<IRadiusServer>.When(server => server != null && !string.IsNullOrEmpty(server.Ip)
                                                                                   && !server.Ip.Equals("0.0.0.0")
                                                                                   && !TestInProcess).
                                                   Do(server => ExecuteClearServer(server))
                                                   .RequeryOnPropertyChanged(this);
            }
        }

        public ICommand CheckServerConnectivityCommand
        {
            get
            {
                return ActionCommand<IRadiusServer>.When(server => server != null && !string.IsNullOrEmpty(server.Ip)
                                                                                   && !server.Ip.Equals("0.0.0.0")
                                                                                   && !TestInProcess).
                                                   Do(StartConnectivityTest)
                                                   .RequeryOnPropertyChanged(this);
            }
        }
        #endregion Properties

        #region Ctor

        public RadiusServersPresenterViewModel(IDevice device, RadiusServerType radiusType, List<IRadiusServer> raduisServersDataLayer = null)
        {
            _device = device;
            Servers = new ObservableCollection<IRadiusServer>();
            TestInProcess = false;
            TestedServerIp = string.Empty;
            _serverChanged = new bool[2];
            _radiusType = radiusType;
            _raduisServersDataLayer = raduisServersDataLayer;
            _title = BLMethods.GetTitleForServerType(_radiusType, true);
            IsClearServerCalled = false; 
        }
        #endregion Ctor

        #region IsErrorOnServerConfig
        public bool IsErrorOnServerConfig
        {
            get
            {
                return _isErrorOnServerConfig;
            }
            set
            {
                _isErrorOnServerConfig = value;
                NotifyOfPropertyChange(() => IsErrorOnServerConfig);
            }
        }
        #endregion

        #region Private Methods
        /// <summary>
        /// True only for a server at that position with a real IP and a status of
        /// ToMobileConnectivityVerified.
        /// </summary>
        private bool IsServerValid(int serverIndex)
        {
            return !string.IsNullOrEmpty(Servers[serverIndex].Ip) &&
                   !Servers[serverIndex].Ip.Equals("0.0.0.0")
                   && (Servers[serverIndex].RadiusServerConnectivity ==
                       RadiusServerConnectivityStatus.ToMobileConnectivityVerified);
        }

        /// <summary>
        /// Every added server is reset to ToMobileConnectivityNa, so IsConfigError reports that a
        /// test is needed until a server is tested.
        /// </summary>
        public void AddServers(List<IRadiusServer> servers)
        {
            Servers.Clear();
            Servers.AddRange(servers);
            Servers.ForEach(a => a.RadiusServerConnectivity = RadiusServerConnectivityStatus.ToMobileConnectivityNa);
            NotifyOfPropertyChange(() => Servers);
        }

        private void EditRadiusServerDialog(IRadiusServer server)
        {
            /////If the radius is Accounting then make it true
            /////If the Radius is NMS and it is setting the Accounting server then make it true
            bool isAccounting = server.ServerType == RadiusServerType.RadiusAccounting || server.ServerType == RadiusServerType.NmsRadiusServer;

            var radiusServerDialog = new EditRadiusServerViewModel(_device, server, Servers.ToList(), _radiusType, isAccounting);

            // ShowDialog blocks until the dialog closes, so the IsTestRequired read below is the
            // dialog's final value; a server with Index 2 records it in slot 1.
            IoC.Get<IWindowManager>().ShowDialog(radiusServerDialog, null);
            _serverChanged[server.Index - 1] = radiusServerDialog.IsTestRequired;
        }

        private void ExecuteClearServer(IRadiusServer server)
        {
            // The flag is set before the shared clear routine runs against a copy of the server
            // list.
            IsClearServerCalled = true;
            EditRadiusServerViewModel.ClearServer(server, Servers.ToList(), _device);
        }

        private List<IRadiusServer> GetServersByRadiusType(IRadiusBase radiusDataLayer)
        {
            // Picks the data-layer list that matches this presenter's type; for
            // AccountingRadiusServerStbc the data layer is cast to IRadius to reach its
            // AccountingServers, and any other type falls back to Servers.
            switch (_radiusType)
            {
                case RadiusServerType.PrwRadiusServer:
                    return radiusDataLayer.Servers;

                case RadiusServerType.AccountingRadiusServerStbc:
                    return ((IRadius)radiusDataLayer).AccountingServers;

                case RadiusServerType.RadiusAccounting:
                    return radiusDataLayer.AccountingServers;

                default:
                    return radiusDataLayer.Servers;
            }
        }

        private void StartConnectivityTest(IRadiusServer server)
        {
            // Tests run only on a base-station device; for any other device the call does nothing
            // and TestInProcess stays unchanged.
            var bts = _device as IBts;
            if (bts == null)
            {
                return;
            }

            var index = server.Index;
            // Writes 4 to the server's connectivity MIB at the server's index. The duplicate MIB
            // gets the same value only when the support object is ISupportMp without RADIUS SNMP
            // authentication support and a duplicate MIB is defined.
            bts.SetAttributeData(server.ConnectivityMib, 4, index);

            var settingsSupport = bts.Support as ISupportMp;
            if ((settingsSupport!=null) && !settingsSupport.RadiusSnmpAuthenticationSupported && server.ConnectivityMibDuplicate != null)
            {
                bts.SetAttributeData(server.ConnectivityMibDuplicate, 4, index);
            }

            // The callback runs once the request completes; a null event or one carrying an error
            // ends the test with a message box.
            bts.SetDataRequest(BLConsts.eMPBLInterrupts.AllPPDIndication, ev =>
                {
                    if (ev == null || ev.Error != null)
                    {
                        TestInProcess = false;
                        MessageBoxViewModel.Show(
                            "Set check connectivity failed.",
                            "Radius Server");

                        return;
                    }
                    
                    RadiusServerError = string.Empty;
                    IsErrorOnServerConfig = false;
                    // On success the monitor is started and the counter reset before subscribing,
                    // so the first notification of this test is counted as 1.
                    var radiusDataLayer = bts.GetRadius(_radiusType);
                    var radiusServersDataLayer = GetServersByRadiusType(radiusDataLayer);
                    bts.StartRadiusConfigMonitor(_radiusType);
                    _samples = 0;

                    // Both the data-layer list and Servers are indexed by server Index minus 1, so
                    // the two lists must hold the servers in the same order.
                    BindNotifier.NotifyOn(radiusServersDataLayer[index - 1],
                                          "RadiusServerConnectivity",
                                          (a, b) =>
                                          {
                                              var radiusStatus = (RadiusServerConnectivityStatus)a;

                                              // Every notification updates the shown status, but
                                              // the test cannot end on the first one: with
                                              // _samples at 1 the handler returns. From the second
                                              // notification on, any status other than
                                              // ToMobileInProgress ends the test, unsubscribes and
                                              // stops the monitor.
                                              Servers[index - 1].RadiusServerConnectivity = radiusStatus;

                                              _samples++;
                                              if (_samples <2)
                                              {
                                                  return;
                                              }

                                              if (radiusStatus != RadiusServerConnectivityStatus.ToMobileInProgress)
                                              {
                                                  TestInProcess = false;
                                                  _serverChanged[index - 1] = false;
                                                  BindNotifier.UnNotifyOn(radiusServersDataLayer[index - 1],
                                                                          "RadiusServerConnectivity");
                                                  bts.StopRadiusConfigMonitor(_radiusType);
                                              }
                                          });
                });

            // Set right after the request is issued; the callback clears TestInProcess again on
            // failure or on a settled status.
            TestedServerIp = Servers[index -1].Ip;
            TestInProcess = true;
        }

        public bool IsConfigError()
        {
            // An error means no server is ToMobileConnectivityVerified. Statuses Na and Na give
            // SERVER_NOT_TESTED; Na and any other unverified status give NO_SERVER_DETECTED; an
            // empty Servers list counts as an error with SERVER_NOT_TESTED, since All is true on
            // an empty sequence.
            var error = Servers.All(a => a.RadiusServerConnectivity != RadiusServerConnectivityStatus.ToMobileConnectivityVerified);

            if (error)
            {
                RadiusServerError = Servers.All(a => a.RadiusServerConnectivity == RadiusServerConnectivityStatus.ToMobileConnectivityNa) ?
                                                                       SERVER_NOT_TESTED : NO_SERVER_DETECTED;
            }
            else
            {
                RadiusServerError = string.Empty;
            }
            
            IsErrorOnServerConfig = error;

            return error;
        }

        #endregion Private Methods
    }
}
