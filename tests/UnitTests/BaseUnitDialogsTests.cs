using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using SnmpUnit;
using WmuxBusinessLogic;
using WmuxBusinessLogicCS.Utilites;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Interfaces;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The main program's dialogs on a sector base unit: each dialog's own request (016's
    /// view models and 009's managers) against stubs/SnmpUnit (oduHBSIntegratedAntenna), through the data
    /// layer that 019's CBLController creates at login, set up as in LoginFlowTests.
    /// </summary>
    [Collection("Caliburn IoC")]
    public partial class BaseUnitDialogsTests : IDisposable
    {
        private const int Wait = 30000;
        internal readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        private readonly IRuntimeSettings _settings = BusinessLogicTests.Fake.Of<IRuntimeSettings>();
        private readonly CBLController _controller = new CBLController();
        internal readonly UnitAgent _unit;

        public BaseUnitDialogsTests()
        {
            _unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Product = "oduHBSIntegratedAntenna",
                Verbose = Environment.GetEnvironmentVariable("UNIT_VERBOSE") != null
            });
            _unit.Set("MajorAgentVersion", "33");
            _unit.Set("MinorAgentversion", "15");
            _unit.Set("BtsState", "7");
            _unit.Set("SysContact", "Mast 3");
            _unit.Set("MaxNumOfHSUs", "16"); // read at login: the registered HSUs of BaseUnitDialogsMoreTests
            _unit.Set("SysName", "HBS-3"); _unit.Set("ProductName", "HBS 5200"); // read at login (BaseUnitLeftoversTests)
            _unit.Set("RadiusAuthorizationMode", "2"); _unit.Set("ServiceCategoryName.1", "Gold"); // RADIUS authorization: the HSUs' advanced categories
            _unit.Start();

            var values = BusinessLogicTests.Fake.Get(_settings).Values;
            values["RecentIpAddresses"] = new List<string> { "127.0.0.1" };
            values["MonitorInterval"] = 2000;
            values["Timeout"] = 2000;
            values["SectorMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            values["LinkMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
            Directory.CreateDirectory(files);
            if (!File.Exists(Path.Combine(files, "info.dat")))
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));

            _services[typeof(IRuntimeSettings)] = _settings;
            _services[typeof(ISwuSettings)] = _settings;
            _services[typeof(IDataAccess)] = _controller;
            _services[typeof(IServiceLocator)] = new WmuxLogin.ServiceLocator();
            _services[typeof(IDebugHsuMultiplier)] = new DebugHsuMultiplier();
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;

            Assert.Null(LoginFlowTests.Answer<IPreLoginResult>(done => _controller.InitApplication(new[] { "RENRELORManager.exe" }, new ResultCallback<IPreLoginResult>(done))).Error);
            _settings.UserType = GlobalConsts.eUserType.OPERATOR;
            _settings.LoginSnmpVersion = GlobalConsts.SnmpMode.V2;
            Assert.Null(LoginFlowTests.Answer<ILoginResult>(done => _controller.Login(new LoginParams
            {
                IpAddress = "127.0.0.1", OduEndPointPort = _unit.Port, ReadOnlyCommunity = "public", ReadWriteCommunity = "private",
                UserType = GlobalConsts.eUserType.OPERATOR, LoginSnmpVersion = GlobalConsts.SnmpMode.V2
            }, true, done)).Error);
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Bts != null && _controller.Sector.Bts.Status == BLConsts.eBtsStates.transceiving), "base unit read");
            // The main screen is up once the unit's queries are built (its channel manager is read after them).
            Assert.True(LoginFlowTests.Eventually(() => ((ILocalDevice)Bts).ChannelManager != null), "base unit's queries");
        }

        public void Dispose()
        {
            _controller.Logout();
            _unit.Dispose();
            IoC.GetInstance = _previousGetInstance;
        }

        internal IBts Bts => _controller.Sector.Bts;

        /// <summary>
        /// 016 ConfigurationViewModel.SendDataRequest: its pages come from the unit; a page's Apply (the
        /// device's SetAttributeData and SetDataRequest) sets the value on the unit.
        /// </summary>
        [Fact]
        public void ConfigurationDialogLoadsItsPagesAndAppliesAValue()
        {
            var pages = (Dictionary<BLConsts.eConfigPages, IModel>)Load(BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR);

            Assert.Equal("Mast 3", ((ISystem)pages[BLConsts.eConfigPages.SystemInfo]).SysContact);
            Assert.True(pages.ContainsKey(BLConsts.eConfigPages.IpParams));

            Bts.SetAttributeData(MibAttributes.SysContact, "Mast 4");
            Assert.Null(LoginFlowTests.Answer<IUIResponse>(done => Bts.SetDataRequest(BLConsts.eMPBLInterrupts.BASIC_SET, new ResultCallback<IUIResponse>(done))).Error);
            Assert.Equal("Mast 4", _unit.Get("SysContact"));
        }

        /// <summary>
        /// The loads of 016's dialogs on the base unit (activation wizard, VLAN, QoS, service categories,
        /// RADIUS user authentication, automatic realignment, bridge table, HSS discovery, recent events
        /// counter, HSS monitor), each with its own request and index, return the unit's data.
        /// </summary>
        [Fact]
        public void DialogLoadsReturnTheUnitsData()
        {
            _unit.Set(MibAttributes.HbsBridgeUnicastTableSize, "2");
            _unit.Set(MibAttributes.HssNumOfDiscoveredOdus, "2");
            _unit.Set(MibAttributes.HssNumOfAssociatedCU, "2");
            _unit.Set(MibAttributes.RecentEventsCounter, "2");
            _unit.Set(MibAttributes.AutoRealignmentConfiguration + ".1", "1,30,0,0,0,");
            for (int row = 1; row <= 2; row++)
            {
                _unit.Set(MibAttributes.HbsBridgeUnicastTableInterfaceID + "." + row, "1");
                _unit.Set(MibAttributes.HbsBridgeUnicastTableMACAddress + "." + row, "0x00A0B0C0D00" + row);
                _unit.Set(MibAttributes.HssDiscoverOduDescription + "." + row, "Site,10.0.0." + row + ",,,,,Roof,,0,0,HBS-" + row);
                _unit.Set(MibAttributes.HssAssosiatedCUDescription + "." + row, "10.0.1." + row + ",,,,,,,,,HSC-" + row);
            }

            var wizard = (Dictionary<BLConsts.eConfigPages, IModel>)Load(BLConsts.eMPBLInterrupts.GetRadioParams);
            Assert.True(wizard.ContainsKey(BLConsts.eConfigPages.License) && wizard.ContainsKey(BLConsts.eConfigPages.IpParams));
            Assert.NotEmpty(((IVlanConfig)Load(BLConsts.eMPBLInterrupts.DeviceGetVlanConfig)).VlanPorts);
            Assert.IsAssignableFrom<IQosCpeData>(Load(BLConsts.eMPBLInterrupts.qosCPEGetData, 1));
            Assert.IsAssignableFrom<IHsuCategories>(Load(BLConsts.eMPBLInterrupts.HsuCategories));
            Assert.IsAssignableFrom<IRadiusAuthentication>(Load(BLConsts.eMPBLInterrupts.MPBL_CALL_FLOW_USER_AUTHENTICATION_CONFIG_INIT));
            Assert.StartsWith("1,30,", Load(BLConsts.eMPBLInterrupts.EVT_SYS_MON_GET_AUTOREALIGNMENT, 1).ToString());
            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.GET_BTS_BRIDGE_TABLE_CNT_REQ));
            Assert.Equal(2, ((System.Collections.ICollection)Load(BLConsts.eMPBLInterrupts.GET_BTS_BRIDGE_TABLE_RECORD_REQ)).Count);
            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTableCounter));
            Assert.Equal(2, ((System.Collections.ICollection)Load(BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTable)).Count);
            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.emmGetHscMonitorCount));
            Assert.Equal(2, ((System.Collections.ICollection)Load(BLConsts.eMPBLInterrupts.emmGetHscMonitorTable)).Count);
            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER));
        }

        /// <summary>
        /// A read whose query stage the unit's catalogue leaves without variables (the RADIUS access poll of
        /// CMpDeviceBase.ServiceScheduleTimerFired: this unit's catalogue has no such stage) sends nothing: it is
        /// answered at once with no instances, and the dialog's read queued after it goes out and is answered.
        /// </summary>
        [Fact]
        public void AReadOfAnEmptyStageIsAnsweredAndTheNextReadGoesOut()
        {
            _unit.Set(MibAttributes.RecentEventsCounter, "2");

            AsyncResponceEventArgs<IUIResponse> empty = Request(Bts, BLConsts.eMPBLInterrupts.iGetRadiusAthenticationAccessResponse);

            Assert.Equal(GlobalConsts.ErrorStatusSNMP.ERR_ITEM_NO_INSTANCES, empty.Responce.ErrorStatus);
            Assert.Equal(2, (int)Load(BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER));
        }

        /// <summary>Change band (009 ChangeBandOperationServiceBase.GetDeviceBands on the base unit): the unit's bands.</summary>
        [Fact]
        public void ChangeBandListsTheUnitsBands()
        {
            _unit.Set(MibAttributes.ComboBandNumber, "2");
            for (int row = 0; row < 2; row++)
            {
                _unit.Set(MibAttributes.ComboBandId + "." + row, "B" + row);
                _unit.Set(MibAttributes.ComboBandAdminState + "." + row, "1");
            }

            AsyncResponceEventArgs<IList<IBand>> bands = LoginFlowTests.Answer<IList<IBand>>(done => new WmuxDALImpl.AdvancedChangeBandOperationService().GetDeviceBands(Bts, done));

            Assert.Null(bands.Error);
            Assert.Equal(new[] { "B0", "B1" }, bands.Responce.Select(band => band.BandId));
        }

        /// <summary>Licences (009 CDataLayerBase.ActivateDevice): the key is set on the unit and its summary is read back.</summary>
        [Fact]
        public void ALicenceKeyShowsItsSummary()
        {
            // The summary also goes to the event log, whose entries hold WPF brushes (not under Mono).
            var layer = (WmuxDALImpl.CDataLayerBase)_controller.DataLayer;
            IDataAccess dataAccess = BusinessLogicTests.Fake.Of<IDataAccess>();
            BusinessLogicTests.Fake.Get(dataAccess).Values["MpTrapCatcherManager"] = BusinessLogicTests.Fake.Of<IMpTrapCollection>();
            _services[typeof(IDataAccess)] = dataAccess;

            AsyncResponceEventArgs<IActivationData> activation = LoginFlowTests.Answer<IActivationData>(done => layer.ActivateDevice(Bts, "K-1234", done));

            Assert.Equal("K-1234", _unit.Get(MibAttributes.ActivationKey));
            Assert.Equal("K-1234", activation.Responce.Status);
            Assert.True(activation.Responce.IsActivated);
        }

        /// <summary>
        /// Check for updates (009 CDataLayerBase's scheduled check, WebUpdatesManager): the unit's models
        /// are posted to the server that the setting UrlAddress names (a listener on this machine), and
        /// its answer is kept for the dialog.
        /// </summary>
        [Fact]
        public void TheUpdateCheckPostsToTheServerAndShowsItsAnswer()
        {
            var free = new System.Net.Sockets.TcpListener(System.Net.IPAddress.Loopback, 0);
            free.Start();
            int port = ((System.Net.IPEndPoint)free.LocalEndpoint).Port;
            free.Stop();
            using (var server = new System.Net.HttpListener())
            {
                server.Prefixes.Add("http://127.0.0.1:" + port + "/");
                server.Start();
                _settings.UrlAddress = "http://127.0.0.1:" + port + "/updates?";
                var layer = (WmuxDALImpl.CDataLayerBase)_controller.DataLayer;
                LoginFlowTests.WithoutRunnerContext(layer.AddUpdatesToScheduler);

                IAsyncResult pending = server.BeginGetContext(null, null);
                Assert.True(pending.AsyncWaitHandle.WaitOne(Wait), "posted within " + Wait + " ms");
                System.Net.HttpListenerContext request = server.EndGetContext(pending);
                Assert.Equal("POST", request.Request.HttpMethod);
                byte[] answer = System.Text.Encoding.ASCII.GetBytes("LatestManager=9.9\r\nLatestManagerURL=http://127.0.0.1/m\r\nLatestManagerNotify=yes\r\n");
                request.Response.OutputStream.Write(answer, 0, answer.Length);
                request.Response.Close();

                Assert.True(LoginFlowTests.Eventually(() => layer.WebUpdatesMngr.UpdatesData.ManagerVersion == "9.9"), "answer kept");
                Assert.True(layer.WebUpdatesMngr.UpdatesData.Notify);
            }
        }

        /// <summary>Bulk configuration (009 BulkConfigurationProcessController): a file's values are set on the unit.</summary>
        [Fact]
        public void ABulkConfigurationFileSetsItsValuesOnTheUnit()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "<ConfigHolder><Location>Roof 9</Location><RadioName>HBS-9</RadioName></ConfigHolder>");
            var bulk = new WmuxDALImpl.BulkConfig.BulkConfigurationProcessController(Bts);
            bool? parsed = null, finished = null;
            bulk.ConfigFileParsingFinished += (valid, message) => parsed = valid;
            bulk.BulkConfigurationFinished += success => finished = success;

            bulk.ReadConfigurationFile(file);
            Assert.True(parsed);
            LoginFlowTests.WithoutRunnerContext(bulk.StartConfigurating);

            Assert.True(LoginFlowTests.Eventually(() => finished.HasValue), "configured");
            Assert.True(finished);
            Assert.Equal("Roof 9", _unit.Get(MibAttributes.SysLocation));
            Assert.Equal("HBS-9", _unit.Get(MibAttributes.SysName));
            File.Delete(file);
        }

        /// <summary>
        /// 016 BulkConfigurationViewModel with a file whose process ends at once (the QoS mode alone, which no set stage
        /// sends): the dialog hears the process finish, and is free to browse and close again.
        /// </summary>
        [Fact]
        public void BulkConfigurationThatEndsAtOnceFreesTheDialog()
        {
            string file = Path.GetTempFileName();
            File.WriteAllText(file, "<ConfigHolder><QoSMode>3</QoSMode></ConfigHolder>");
            var dialog = new PelveTro.Dialogs.ViewModels.BulkConfig.BulkConfigurationViewModel(Bts);
            // What the dialog's Browse does once its file dialog (WPF) has picked the file.
            var type = typeof(PelveTro.Dialogs.ViewModels.BulkConfig.BulkConfigurationViewModel);
            var controller = (IBulkConfigurationProcessController)type.GetField("_bulkConfigController", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(dialog);
            dialog.IsInProcess = true;
            dialog.ConfigurationFile = file;
            controller.ConfigFileParsingFinished += (Action<bool, string>)Delegate.CreateDelegate(typeof(Action<bool, string>), dialog, "OnConfigFileParsingFinished");
            controller.ReadConfigurationFile(file);
            Assert.True(dialog.IsDataValid, dialog.OperationStatus);

            LoginFlowTests.WithoutRunnerContext(() => dialog.PerformBulkConfigCommand.Execute(null));

            Assert.True(LoginFlowTests.Eventually(() => !dialog.IsInProcess), "finished: " + dialog.OperationStatus);
            Assert.True(dialog.BrawseFileDialogCommand.CanExecute(null));
            File.Delete(file);
        }

        /// <summary>Mobility settings (009 SectorDataLayer): collected from the sector, saved to a file and read back.</summary>
        [Fact]
        public void MobilitySettingsSaveAndReadBack()
        {
            var layer = (WmuxDALImpl.SectorDataLayer)_controller.DataLayer;
            IMobilitySettings collected = null;
            LoginFlowTests.WithoutRunnerContext(() => layer.CollectMobilitySettings(settings => collected = settings));
            Assert.True(LoginFlowTests.Eventually(() => collected != null), "collected");
            string file = Path.GetTempFileName();

            collected.WriteToEncryptedFile(file);
            IMobilitySettings read = layer.GetMobilitySettingsFromEncryptedFile(file);

            Assert.Equal(33, read.MajorAgentVersion);
            Assert.Equal(4, read.MobilityTypeSettings[BLConsts.MobilityTypes.Residential].Count);
            Assert.Equal(4, read.MobilityTypeSettings[BLConsts.MobilityTypes.Mobile].Count);
            File.Delete(file);
        }

        /// <summary>
        /// Upload mobility settings (016 UploadMobilitySettingsViewModel over 009 BtsUploadConfiguration, which ask each HBS
        /// on port 161): the sector's settings file (its two mobile HSUs with their levels, read when they register in one monitor cycle) is uploaded to the window's HBS
        /// (a unit on 127.0.0.1:161 whose HSUs 1 and 2 have the file's type and levels): the level's MIR reaches that HSU; a silent
        /// HBS (127.0.0.2:161) is marked.
        /// </summary>
        [Fact]
        public void UploadMobilitySettingsReachesTheHbsAndMarksASilentOne()
        {
            var layer = (WmuxDALImpl.SectorDataLayer)_controller.DataLayer;
            // Two mobile HSUs, at levels 2 (VLAN transparent) and 3, link (unregistered), then register in one monitor cycle: the sector reads
            // the registration configuration of each.
            foreach (string set in new[] { "MobilitySupport=2", "CpeNumberOfTs.1=2", "MobilTypeInBts.1=3", "MobilLevelInBts.1=2", "MirDownLink.1=7000", "MirUpLink.1=3000", "VlanTblMajorMode.1=8", "MobilTypeInBts.2=3", "MobilLevelInBts.2=3", "MirDownLink.2=5000", "MirUpLink.2=2000", "VlanTblMajorMode.2=8" })
                _unit.Set(set.Split('=')[0], set.Split('=')[1]);
            RegisterAnHsu(BLConsts.eCpeStates.unregistered, 2);
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count == 2), "the HSUs linked");
            RegisterAnHsu(BLConsts.eCpeStates.registered, 2);
            Assert.True(LoginFlowTests.Eventually(() => _controller.Sector.Cpes.Count(cpe => cpe.MobilityLevel != BLConsts.MobilityLevels.Unknown) == 2), "the HSUs' mobility read");
            IMobilitySettings collected = null;
            LoginFlowTests.WithoutRunnerContext(() => layer.CollectMobilitySettings(settings => collected = settings));
            Assert.True(LoginFlowTests.Eventually(() => collected != null), "collected");
            string file = Path.GetTempFileName();
            collected.WriteToEncryptedFile(file);
            using (var hbs = new UnitAgent(new UnitOptions { Port = 161, MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"), Product = "oduHBSIntegratedAntenna" }))
            using (var silent = new System.Net.Sockets.UdpClient(new System.Net.IPEndPoint(System.Net.IPAddress.Parse("127.0.0.2"), 161)))
            {
                foreach (string set in new[] { "MajorAgentVersion=33", "MinorAgentversion=15", "BtsState=7", "MaxNumOfHSUs=16", "MobilitySupport=2", "MobilTypeInBts.1=3", "MobilLevelInBts.1=2", "MobilTypeInBts.2=3", "MobilLevelInBts.2=3" })
                    hbs.Set(set.Split('=')[0], set.Split('=')[1]);
                hbs.Start();
                _settings.ReadWriteCommunity = "private";
                PelveTro.Dialogs.ViewModels.UploadMobilitySettingsViewModel window = null;
                LoginFlowTests.WithoutRunnerContext(() =>
                {
                    window = new PelveTro.Dialogs.ViewModels.UploadMobilitySettingsViewModel(new WindowKey());
                    foreach (string ip in new[] { "127.0.0.1", "127.0.0.2" })
                    {
                        window.AddIpAddress = ip;
                        window.AddCommunity = "private";
                        window.AddCommand.Execute(null);
                    }
                });
                IBtsUploadConfiguration answering = window.BtsCollection[1], quiet = window.BtsCollection[2];
                Assert.True(LoginFlowTests.Eventually(() => answering.IsValid), "the HBS detected: " + answering.Status);
                // The file that the window's Open reads (its file dialog is WPF).
                window.MobilitySettings = layer.GetMobilitySettingsFromEncryptedFile(file);

                LoginFlowTests.WithoutRunnerContext(() => window.StartCommand.Execute(null));

                Assert.True(LoginFlowTests.Eventually(() => !window.IsBusy), "uploaded: " + answering.Status);
                // The file's mobile HSU (level Medium) is registered on the HBS with its type and level, and the
                // level's MIR and VLAN mode reach the HBS's HSU of that type and level (read back from the stand-in's table).
                Assert.Equal("2", window.MobilityCount);
                Assert.Equal(new[] { 2, 3 }, window.MobilitySettings.MobilityTypeSettings[BLConsts.MobilityTypes.Mobile].Where(level => level.Count == 1).Select(level => (int)level.Id).OrderBy(id => id)); // the file's levels
                Assert.Equal(BLConsts.UploadMobilitySettingsStatus.DONE_SUCCESSFULLY, answering.Status);
                Assert.Equal("7000", hbs.Get(MibAttributes.MirDownLink + ".1"));
                Assert.Equal("3000", hbs.Get(MibAttributes.MirUpLink + ".1"));
                Assert.Equal("8", hbs.Get(MibAttributes.VlanTblMajorMode + ".1"));
                Assert.Equal("5000", hbs.Get(MibAttributes.MirDownLink + ".2"));
                Assert.True(LoginFlowTests.Eventually(() => quiet.Status == BLConsts.UploadMobilitySettingsStatus.ErrorDuringProcess), "the silent HBS marked: " + quiet.Status);
                Assert.False(quiet.IsValid);
                window.Dispose();
            }
            File.Delete(file);
        }

        /// <summary>
        /// Estimate throughput (016 EstimateTputViewModel.OkCommand through DeviceMonitorViewModelBase.SetOperation:
        /// the command's text as the service command, then CPE_OPERATION): the unit gets the command text.
        /// </summary>
        [Fact]
        public void EstimateThroughputSendsItsCommandText()
        {
            var command = new BLConsts.CpeOperationCmd { Operation = GlobalConsts.CpeOperation.OPERATION_ESTIMATED_TPUT, MacAddress = "00A0B0C0D0E0", Parameter = 3, Time = 60 };

            Bts.SetAttributeData(MibAttributes.ServiceCommandStr, command.ToString());
            Assert.Null(LoginFlowTests.Answer<IUIResponse>(done => Bts.SetDataRequest(BLConsts.eMPBLInterrupts.CPE_OPERATION, new ResultCallback<IUIResponse>(done))).Error);

            Assert.Equal("1,1,00A0B0C0D0E0,3,60", _unit.Get(MibAttributes.ServiceCommandStr));
        }

        /// <summary>
        /// Diagnostics (009 SectorDiagnosticManager): the on-air unit gets its ten items; all ten come back OK (events,
        /// alarms, spectrum and service categories under the dialogs' requests, the site configuration's pages under the
        /// analysis' names; a unit without events or PM records) and the report is written.
        /// </summary>
        [Fact]
        public void DiagnosticsWritesAReport()
        {
            IDiagnosticManager diagnostics = ((WmuxDALImpl.CDataLayerBase)_controller.DataLayer).DiagnosticMngr;
            IDiagnosticData data = LoginFlowTests.Answer<IDiagnosticData>(done => diagnostics.CreateDiagnosticData(new ResultCallback<IDiagnosticData>(done))).Responce;
            Assert.Equal(10, data.DiagnosticItems.Count);
            foreach (IDiagnosticItem item in data.DiagnosticItems)
                item.IsSelected = true;
            string file = Path.GetTempFileName();
            _settings.DiagnosticsFilePath = file;

            LoginFlowTests.WithoutRunnerContext(diagnostics.StartCollectData);

            Assert.True(LoginFlowTests.Eventually(() => !diagnostics.IsCollectDataInProcess), "collected " + string.Join("|", data.DiagnosticItems.Select(item => item.Name + ": " + item.Status + item.Errors)));
            IEnumerable<IDiagnosticItem> selected = data.DiagnosticItems.Where(item => item.IsSelected).ToList();
            Assert.Equal(selected.Select(item => item.Name + ": OK"), selected.Select(item => item.Name + ": " + item.Status + item.Errors));
            Assert.Contains("Mast 3", File.ReadAllText(file)); // the site configuration's system page
            File.Delete(file);
        }

        /// <summary>009's MobilityTypeConverter (the monitor files' mobility column) prints the declared name, not an alias.</summary>
        [Fact]
        public void MobilityTypeConverterPrintsTheDeclaredName()
        {
            var converter = new MobilityTypeConverter();

            Assert.Equal("Mobile", converter.Convert(BLConsts.MobilityTypes.Mobile, null, null, null));
            Assert.Equal("Nomadic", converter.Convert(BLConsts.MobilityTypes.Nomadic, null, null, null));
        }

        /// <summary>
        /// The performance monitor of the base unit (009 SectorPerfMonitorManager, its air site): the
        /// thresholds and the current record come from the unit and are saved to a file.
        /// </summary>
        [Fact]
        public void PerformanceDataAndThresholdsComeBackAndSaveToAFile()
        {
            _unit.Set(MibAttributes.PerfMonHighTrafficThreshKbps, "2500");
            var record = new byte[37];
            record[3] = 42;
            _unit.Set(MibAttributes.PerfMonCurrent + ".2", "0x" + BitConverter.ToString(record).Replace("-", string.Empty));
            IPerfMonitorManager monitor = ((WmuxDALImpl.CDataLayerBase)_controller.DataLayer).GetPerfMonitorManager(Bts);
            monitor.Interval = PmInterval.Current;
            monitor.MonitorSite = PerfMonSite.RfSystemIn;

            AsyncResponceEventArgs<IThresholds> thresholds = LoginFlowTests.Answer<IThresholds>(done => monitor.GetThresholds(new ResultCallback<IThresholds>(done)));
            AsyncResponceEventArgs<ITableDataList<IPerformanceData>> data = LoginFlowTests.Answer<ITableDataList<IPerformanceData>>(done => monitor.GetRawData(new ResultCallback<ITableDataList<IPerformanceData>>(done)));
            string file = Path.GetTempFileName();
            monitor.SaveToFile(file);

            Assert.Equal("2500", thresholds.Responce.TrafficThresh);
            Assert.Single(data.Responce);
            Assert.Equal(2, File.ReadAllLines(file).Length);
            Assert.Contains("\t42\t", File.ReadAllLines(file)[1]);
            File.Delete(file);
        }

        /// <summary>A dialog's load: its request comes back without error, with the data object.</summary>
        internal object Load(BLConsts.eMPBLInterrupts interrupt, int index = 0)
        {
            AsyncResponceEventArgs<IUIResponse> answer = Request(Bts, interrupt, index);
            Assert.Null(answer.Error);
            Assert.Equal(GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR, answer.Responce.ErrorStatus);
            Assert.NotNull(answer.Responce.DataObject);
            return answer.Responce.DataObject;
        }

        /// <summary>A dialog's GetDataRequest, answered.</summary>
        private static AsyncResponceEventArgs<IUIResponse> Request(IDeviceBase device, BLConsts.eMPBLInterrupts interrupt, int index = 0)
        {
            return LoginFlowTests.Answer<IUIResponse>(done => device.GetDataRequest(interrupt, new ResultCallback<IUIResponse>(done), index));
        }
    }
}
