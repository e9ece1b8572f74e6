using System;
using System.Collections.Generic;
using System.IO;
using System.IO.Compression;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using System.Xml.Linq;
using System.Xml.Serialization;
using Caliburn.Micro;
using SnmpUnit;
using VelmeVan.AntAlignment.ViewModels;
using VelmeVan.Pages.ViewModels;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALImpl.AntennaAlignment;
using WmuxDALImpl.Fta;
using WmuxDALImpl.Fta.Data;
using WmuxDALImpl.Fta.Helpers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Services;
using WmuxDALIntefaces.SiteSurveyor;
using WmuxSnmpMng;
using WorkOrderServer;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The field tool's workflow below WPF: 009's working-order exchange against the
    /// working-order server stand-in (stubs/WorkOrderServer) and 022's alignment page and 009's
    /// alignment against the SNMP unit stand-in (stubs/SnmpUnit). The exchange runs in an application
    /// domain of its own, so that the settings it reads are its own (the server's host and port:
    /// "ftaserverhost"); the alignment in one domain shared by its tests (AlignmentDomain).
    /// </summary>
    public class FieldWorkflowTests : IDisposable, IClassFixture<FieldWorkflowTests.AlignmentDomain>
    {
        private const int Wait = 15000;
        private const int ProjectId = 4711;
        private readonly string _root = Path.Combine(Path.GetTempPath(), "fieldworkflow-" + Guid.NewGuid().ToString("N"));
        private readonly AlignmentDomain _alignment;

        public FieldWorkflowTests(AlignmentDomain alignment)
        {
            _alignment = alignment;
            Directory.CreateDirectory(_root);
        }

        public void Dispose()
        {
            Directory.Delete(_root, true);
        }

        [Fact]
        public void OrdersComeFromTheServerOfTheSettingsAndAResultFileGoesUp()
        {
            using (var server = new OrderServer(0, Path.Combine(_root, "server")))
            {
                server.Start();
                var orders = new ProjectWorkingOrders { ProjectID = ProjectId, ProjectName = "North" };
                orders.SiteWalkWorkingOrders.Add(new SiteWalkWorkingOrder { ID = 11, SmallCellName = "Pole 11" });
                using (var file = File.Create(server.OrdersFile(ProjectId)))
                    new XmlSerializer(typeof(ProjectWorkingOrders)).Serialize(file, orders);

                string[] statuses = RunInDomain("127.0.0.1:" + server.Port, FieldClient.Exchange);

                // The orders file as the server keeps it (the status the controller reads as retrieved);
                // an unknown project; the result file upload.
                Assert.Equal(new[] { (int)WorkingOrderDownloadStatus.WorkingOrderRetrived + "", (int)WorkingOrderDownloadStatus.IncorrectProjectIdFound + "", "uploaded" }, statuses);
                Assert.Equal(File.ReadAllBytes(server.OrdersFile(ProjectId)),
                    File.ReadAllBytes(Path.Combine(_root, "WorkingOrders", ProjectId + ".wo")));
                Assert.Equal("result of order 11", File.ReadAllText(Path.Combine(server.ResultsFolder(ProjectId), FieldClient.ResultFile)));
                Assert.False(File.Exists(Path.Combine(_root, "Results", FieldClient.ResultFile)));
                Assert.StartsWith("GET /RsyncServer/api/WorkingOrders?workingOrderType=PropertyValidation&projectID=4711&lastUpdated=0&", server.Requests[0]);
                Assert.StartsWith("POST /RsyncServer/api/WorkingOrders?workingOrderType=", server.Requests[2]);
                Assert.Contains("&projectID=4711&workingOrderID=11&majorInterfaceVersion=1&minorInterfaceVersion=0&hostName=FIELDPC", server.Requests[2]);
            }
        }

        [Fact]
        public void AlignmentPageWritesTheChannelPickedOnItToTheUnit()
        {
            string[] results = _alignment.Run(Alignment.Run);

            // Detected as an HSU (012: TypeCPE); the page's air data (the unit's channel bandwidth,
            // 20000 kHz); then the frequency and bandwidth picked on the page as the unit's operating
            // channel and channel bandwidth, and the unit's answer to the set.
            Assert.Equal(new[] { ((int)GlobalConsts.eProjectType.TypeCPE).ToString(), "20", "5745000", "40000", "answered" }, results);
        }

        [Fact]
        public void AlignmentStartsTheUnitsAlignmentAndReadsItsAimAngle()
        {
            string[] results = _alignment.Run(Alignment.Aim);

            // 009's alignment element: the unit's alignment command set to Initial, then the aim
            // angle polled from the unit (its current manual angle).
            Assert.Equal(new[] { ((int)GlobalConsts.eProjectType.TypeCPE).ToString(), ((int)AlignmentMode.Initial).ToString(), "12" }, results);
        }

        [Fact]
        public void FieldControllerConnectsToTheUnit()
        {
            string[] results = _alignment.Run(Alignment.Connect);

            // 009's controller started as 022's hosting window starts it: logged in, it is connected
            // once the HSU's data layer raises its first monitor update.
            Assert.Equal(new[] { ((int)GlobalConsts.eProjectType.TypeCPE).ToString(), ConnectionStates.CONNECTED.ToString() }, results);
        }

        [Fact]
        public void FetchedOrdersFillTheOrderTableAndAStoredResultMarksItsOrderAndGoesUp()
        {
            using (var server = new OrderServer(0, Path.Combine(_root, "server")))
            {
                server.Start();
                var orders = new ProjectWorkingOrders { ProjectID = ProjectId, ProjectName = "North" };
                orders.SiteWalkWorkingOrders.Add(new SiteWalkWorkingOrder { ID = 11, SmallCellName = "Pole 11" });
                orders.CommissioningWorkingOrders.Add(new CommissioningWorkingOrder { ID = 12, SmallCellName = "Pole 12" });
                using (var file = File.Create(server.OrdersFile(ProjectId)))
                    new XmlSerializer(typeof(ProjectWorkingOrders)).Serialize(file, orders);

                string[] results = RunInDomain("127.0.0.1:" + server.Port, FieldController.Run);

                // The site-walk orders in 022's table and the project's name; the order marked
                // as done once its result is stored, and the result file uploaded from the folder.
                Assert.Equal(new[] { "Pole 11", "North", "True", "uploaded" }, results);
                string uploaded = Directory.GetFiles(server.ResultsFolder(ProjectId)).Single();
                Assert.Matches(@"^11_4711_0_0_[^_]+_1_\d{14}\.jvts\.gz$", Path.GetFileName(uploaded));
                using (var file = File.OpenRead(uploaded))
                using (var zip = new GZipStream(file, CompressionMode.Decompress))
                {
                    var stored = (Results)new XmlSerializer(typeof(Results)).Deserialize(zip);
                    Assert.Equal(11, stored.SiteWalkResults.WorkingOrderID);
                    Assert.Equal(ProjectId, stored.SiteWalkResults.ProjectID);
                }
            }
        }

        // ---- the field tool's side, in its own domain ----

        /// <summary>
        /// Runs the action in a new domain whose settings are the tests' (018 App.config) with
        /// ftaserverhost set, if given; the action leaves its results as the domain's data "results".
        /// </summary>
        private string[] RunInDomain(string serverHost, CrossAppDomainDelegate action)
        {
            XDocument config = XDocument.Load(AppDomain.CurrentDomain.SetupInformation.ConfigurationFile);
            if (serverHost != null)
                config.Root.Element("appSettings").Elements("add").Single(e => (string)e.Attribute("key") == "ftaserverhost")
                    .SetAttributeValue("value", serverHost);
            string configFile = Path.Combine(_root, "field.config");
            config.Save(configFile);
            AppDomain domain = AppDomain.CreateDomain("field tool", null, new AppDomainSetup
            {
                ApplicationBase = AppDomain.CurrentDomain.BaseDirectory,
                ConfigurationFile = configFile
            });
            try
            {
                domain.SetData("root", _root);
                domain.DoCallBack(action);
                return (string[])domain.GetData("results");
            }
            finally
            {
                AppDomain.Unload(domain);
            }
        }

        private static class FieldClient
        {
            /// <summary>WOID_PID_MAJOR_MINOR_HOST_TYPE_TIME, the name the upload's URL is made from (type 1: site walk).</summary>
            public const string ResultFile = "11_4711_1_0_FIELDPC_1_20240131142500.jvts.gz";

            public static void Exchange()
            {
                string root = (string)AppDomain.CurrentDomain.GetData("root");
                var shared = new SharedData(root) { ProjectId = ProjectId };
                IoC.GetInstance = (type, key) => type == typeof(IFtaSharedDataService) ? shared : null;
                Directory.CreateDirectory(shared.WorkingOrdersPath);
                Directory.CreateDirectory(shared.ResultsPath);
                var statuses = new List<string>();
                try
                {
                    var http = new HttpCommunicationHelper();
                    statuses.Add(((int)Fetch(http)).ToString());
                    shared.ProjectId = 4712;
                    statuses.Add(((int)Fetch(http)).ToString());

                    File.WriteAllText(Path.Combine(shared.ResultsPath, ResultFile), "result of order 11");
                    http.CheckFilesToSend();
                    DateTime end = DateTime.UtcNow.AddMilliseconds(Wait);
                    while (File.Exists(Path.Combine(shared.ResultsPath, ResultFile)) && DateTime.UtcNow < end)
                        Thread.Sleep(50);
                    statuses.Add(File.Exists(Path.Combine(shared.ResultsPath, ResultFile)) ? "not uploaded" : "uploaded");
                }
                finally
                {
                    shared.CloseApplicationRequest(); // ends the HTTP log's writer thread
                    AppDomain.CurrentDomain.SetData("results", statuses.ToArray());
                }
            }

            private static WorkingOrderDownloadStatus Fetch(HttpCommunicationHelper http)
            {
                var done = new ManualResetEventSlim();
                WorkingOrderDownloadStatus status = WorkingOrderDownloadStatus.Unknown;
                http.SendHttpRequestToServer(s => { status = s; done.Set(); });
                Assert.True(done.Wait(Wait), "the server's answer");
                return status;
            }
        }

        /// <summary>
        /// 009's controller opening the project (OpenProject: the local orders file, then the server's),
        /// 022's order table over its orders, then a site-walk result stored for the order picked. No
        /// runtime settings here: under Mono a second domain that makes the WPF stand-ins
        /// (WpfTypesForMono) besides the alignment's brings the runtime down.
        /// </summary>
        private static class FieldController
        {
            public static void Run()
            {
                string root = (string)AppDomain.CurrentDomain.GetData("root");
                var shared = new SharedData(root) { ProjectId = ProjectId };
                Directory.CreateDirectory(shared.WorkingOrdersPath);
                Directory.CreateDirectory(shared.ResultsPath);
                IDataAccess dataAccess = Stand.Of<IDataAccess>();
                IUserDataLayer dataLayer = Stand.Of<IUserDataLayer>();
                Stand.Get(dataLayer).Values["SiteSurveyor"] = Stand.Of<ISiteSurveyor>();
                Stand.Get(dataAccess).Values["DataLayer"] = dataLayer;
                var services = new Dictionary<Type, object>
                {
                    [typeof(IFtaSharedDataService)] = shared,
                    [typeof(IDataAccess)] = dataAccess,
                    [typeof(IServiceLocator)] = new Locator(new Tiles())
                };
                IoC.GetInstance = (type, key) => services.TryGetValue(type, out var service) ? service : null;
                var results = new List<string>();
                try
                {
                    using (var controller = new FtaProcessController())
                    {
                        Stand.Get(dataAccess).Values["FtaController"] = controller;
                        shared.FtaWorkingMode = FtaModes.SiteWalk;
                        controller.OpenProject();
                        Until(() => shared.ServerConnectionState == ConnectionStates.CONNECTED);

                        var table = new WorkingOrderListViewModel();
                        typeof(WorkingOrderListViewModel).GetMethod("ReadOrder", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(table, null);
                        results.Add(string.Join(",", table.Orders.Select(o => o.SmallCellName)));
                        results.Add(shared.ProjectName);

                        shared.CurrentOrder = table.Orders[0].Order;
                        controller.StoreSiteWalkOutputData(new List<ITputChannelData>());
                        results.Add(table.Orders[0].Order.ResultsExist.ToString());
                        Until(() => Directory.GetFiles(shared.ResultsPath).Length == 0);
                        results.Add(Directory.GetFiles(shared.ResultsPath).Length == 0 ? "uploaded" : "not uploaded");
                    }
                }
                finally
                {
                    shared.CloseApplicationRequest(); // ends the HTTP log's writer thread
                    AppDomain.CurrentDomain.SetData("results", results.ToArray());
                }
            }

            /// <summary>The singleton services' factory for the map tiles the controller asks of it after a fetch.</summary>
            internal sealed class Tiles : ISingletoneServiceFactory, ITilesDownloadHelper
            {
                public T Service<T>() where T : class, ISingletoneService { return this as T; }
                public void RemoveAllServices() { }
                public void RemoveService<T>() where T : ISingletoneService { }
                public void DownloadTiles(IWorkingOrdersCollection internalWorkingOrders, int projectId) { }
                public void Dispose() { }
            }
        }

        /// <summary>
        /// 022's first alignment page and 009's alignment element on 009's HSU-direct data layer, wired as 019's CBLController does
        /// at login (012's adapter, the detection read, then the layer it makes for an HSU, Asn:
        /// CpeDataLayer.Init), against the SNMP unit stand-in. The runtime settings and the other services the layer fetches from IoC are
        /// stand-ins of their 005 interfaces (004/019 register the real ones).
        /// </summary>
        private static class Alignment
        {
            /// <summary>
            /// The settings and the data layer name WPF types, which Mono lacks: WpfTypesForMono
            /// (DataLayerSnmpTests) offers them; its module initializer does not run in a new domain
            /// under Mono, so this domain asks for them first.
            /// </summary>
            public static void Run()
            {
                InDomain(results => WithLayer(results, Page));
            }

            public static void Aim()
            {
                InDomain(results => WithLayer(results, AimAngle));
            }

            public static void Connect()
            {
                InDomain(results => WithLayer(results, Connects));
            }

            private static void InDomain(Action<List<string>> action)
            {
                WpfTypesForMono.Offer();
                var results = new List<string>();
                try
                {
                    action(results);
                }
                finally
                {
                    AppDomain.CurrentDomain.SetData("results", results.ToArray());
                }
            }

            private static void WithLayer(List<string> results, Action<UnitAgent, CpeDataLayer, List<string>> use)
            {
                var services = new Dictionary<Type, object>();
                IoC.GetInstance = (type, key) => services.TryGetValue(type, out var service) ? service : null;
                using (var unit = new UnitAgent(new UnitOptions
                {
                    Port = 0,
                    MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                    Product = "oduHSUIntegratedAntenna"
                }))
                {
                    unit.Set("OperationChannel", "5800000");
                    unit.Set("ChannelBW", "20000");
                    unit.Start();

                    ProductInfo();
                    IRuntimeSettings settings = Stand.Of<IRuntimeSettings>();
                    Dictionary<string, object> values = Stand.Get(settings).Values;
                    values["IpAddress"] = "127.0.0.1";
                    values["ReadOnlyCommunity"] = "public";
                    values["ReadWriteCommunity"] = "private";
                    values["SnmpWorkingMode"] = GlobalConsts.SnmpMode.V2;
                    values["SubProjectType"] = GlobalConsts.SubProjectTypes.PMP_ProjectType;
                    values["MonitorInterval"] = 1000;
                    values["Timeout"] = 2000;
                    values["SectorMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
                    values["LinkMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
                    services[typeof(IRuntimeSettings)] = settings;
                    IOutFile outFile = Stand.Of<IOutFile>();
                    Stand.Get(outFile).Values["GetFileWriter"] = (Func<object[], object>)(args => outFile);
                    IDataAccess dataAccess = Stand.Of<IDataAccess>();
                    Stand.Get(dataAccess).Values["OutFileWriter"] = outFile;
                    Stand.Get(dataAccess).Values["MpTrapCatcherManager"] = Stand.Of<IMpTrapCollection>();
                    services[typeof(IDataAccess)] = dataAccess;
                    services[typeof(IServiceLocator)] = new Locator(Stand.Of<IAppAdministrationService>(), new FieldController.Tiles());
                    services[typeof(IDebugHsuMultiplier)] = Stand.Of<IDebugHsuMultiplier>();
                    services[typeof(IFtaSharedDataService)] = new FtaSharedDataService();

                    Info info = GlobalConsts.m_Info;
                    using (var adapter = new CBLCommunicationAdapter(new SBLControllerParams
                    {
                        ODUIPENDPoint = new IPEndPoint(IPAddress.Loopback, unit.Port),
                        ReadOnlyCommunity = "public",
                        ReadWriteCommunity = "private",
                        Prefix = info.GetKey("GeneralMIBPrefix"),
                        ObjectID = info.GetKey("ProductsMIBPrefix"),
                        ObjectID2K = info.GetKey("RENRELOR2000ProductPrefix"),
                        ObjectIDGSS = info.GetKey("GSUProductPrefix"),
                        ObjectIdBts = info.GetKey("PMPBSProductPrefix"),
                        ObjectIdCpe = info.GetKey("PMPSUProductPrefix"),
                        ObjectIDISU = info.GetKey("SyncUnitPrefix") + ".2.1",
                        ObjectIDGSU = info.GetKey("SyncUnitPrefix") + ".2.2",
                        ShortInterval = 2000,
                        BackgroundInterval = 1000,
                        MaxNumberOfSNMPRetries = 3,
                        NumberOfSimultaneousPackets = 4
                    }))
                    {
                        SNMPVariables detected = null;
                        adapter.GetData(new List<string> { "sysObjectID|0" }, GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref detected);
                        GlobalConsts.eProjectType project = adapter.GetMyProjectType(detected[0].Value);
                        results.Add(((int)project).ToString());
                        values["ProjectType"] = project;
                        adapter.ProjectType = project;

                        using (var layer = new CpeDataLayer())
                        {
                            Stand.Get(dataAccess).Values["DataLayer"] = layer;
                            Stand.Get(dataAccess).Values["CpeDataLayer"] = layer;
                            layer.Init(adapter);
                            // The unit's first read (agent, capabilities) fills its query catalogue, the
                            // alignment stages among them; then the device makes its channel manager anew.
                            object first = layer.CpeDirect.ChannelManager;
                            Until(() => layer.CpeDirect.ChannelManager != first);
                            use(unit, layer, results);
                        }
                    }
                }
            }

            private static void Page(UnitAgent unit, CpeDataLayer layer, List<string> results)
            {
                // The page asks for the air data (its lists), then writes what is picked on it.
                var page = new InitialPageViewModel();
                page.RequestAirData();
                Until(() => page.CurrentCbw != null);
                results.Add(page.CurrentCbw);
                page.CurrentCbw = "40";
                page.CurrentFrequency = "5745.000";
                var answered = new ManualResetEventSlim();
                page.PerformSetData(answered.Set);
                Until(() => unit.Get("ChannelBW") == "40000");
                results.Add(unit.Get("OperationChannel"));
                results.Add(unit.Get("ChannelBW"));
                // The page goes on once the unit has answered the set (008 DeviceBase.SetDataRequest).
                results.Add(answered.Wait(Wait) ? "answered" : "no answer");
            }

            private static void AimAngle(UnitAgent unit, CpeDataLayer layer, List<string> results)
            {
                unit.Set("CurrentManualAngle", "12");
                var angles = new System.Collections.Concurrent.BlockingCollection<int>();
                IAntennaAlignmentElement element = layer.AntAlignmnetElement;
                element.CurrentAngleChanged += angles.Add;
                try
                {
                    element.StartAlignmentProcess();
                    bool read = angles.TryTake(out int angle, Wait);
                    results.Add(unit.Get("AlignmentCmd"));
                    results.Add(read ? angle.ToString() : "no angle");
                }
                finally
                {
                    ((IDisposable)element).Dispose();
                }
            }

            private static void Connects(UnitAgent unit, CpeDataLayer layer, List<string> results)
            {
                // The login (004/019's IDataAccess) answers with the data layer made above.
                IDataAccess dataAccess = IoC.Get<IDataAccess>();
                Stand.Get(dataAccess).Values["Login"] = (Func<object[], object>)(args =>
                {
                    ((Action<LogoFX.Async.AsyncResponceEventArgs<ILoginResult>>)args[2])(new LogoFX.Async.AsyncResponceEventArgs<ILoginResult>());
                    return null;
                });
                IFtaSharedDataService shared = IoC.Get<IFtaSharedDataService>();
                using (var controller = new FtaProcessController())
                {
                    controller.StartApplication();
                    Until(() => shared.DeviceConnectionState == ConnectionStates.CONNECTED);
                    results.Add(shared.DeviceConnectionState.ToString());
                }
            }

            /// <summary>The product information (Files/info.dat) that CBLController.InitApplication loads.</summary>
            private static void ProductInfo()
            {
                // Info reads Application.StartupPath\Files\info.dat; under the test host that is the host's folder.
                string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
                Directory.CreateDirectory(files);
                if (!File.Exists(Path.Combine(files, "info.dat")))
                    File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));
                bool failed = true;
                GlobalConsts.eErrorsNumbers error = GlobalConsts.eErrorsNumbers.eInfoNewFailure;
                GlobalConsts.m_Info = new Info(GlobalConsts.WmuxCompanyInfoName.Split(' ')[0], ref failed, ref error);
                Assert.False(failed, error.ToString());
            }
        }

        /// <summary>
        /// The one domain the alignment tests share: under Mono a second domain that makes the WPF
        /// stand-ins (WpfTypesForMono) brings the runtime down, so the HSU's data layer runs in this
        /// one for each of them. Its settings are the tests' (018 App.config).
        /// </summary>
        public sealed class AlignmentDomain : IDisposable
        {
            private readonly AppDomain _domain = AppDomain.CreateDomain("alignment", null, AppDomain.CurrentDomain.SetupInformation);

            public string[] Run(CrossAppDomainDelegate action)
            {
                _domain.DoCallBack(action);
                return (string[])_domain.GetData("results");
            }

            public void Dispose()
            {
                AppDomain.Unload(_domain);
            }
        }

        private static void Until(Func<bool> condition)
        {
            DateTime end = DateTime.UtcNow.AddMilliseconds(Wait);
            while (!condition() && DateTime.UtcNow < end)
                Thread.Sleep(50);
        }

        /// <summary>004's ServiceLocator for the factories the data layer and the controller ask of it.</summary>
        private sealed class Locator : IServiceLocator
        {
            private readonly object[] _factories;

            public Locator(params object[] factories)
            {
                _factories = factories;
            }

            public T ServiceFactory<T>() where T : class, IServiceFactory
            {
                return _factories.OfType<T>().FirstOrDefault();
            }
        }

        /// <summary>
        /// An object of an interface: properties return what Values holds (or what was set), methods
        /// return Values[name] (a Func is called with the arguments), events keep their handlers.
        /// </summary>
        private sealed class Stand : RealProxy, IRemotingTypeInfo
        {
            private readonly Type _type;
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            private readonly Dictionary<string, Delegate> _events = new Dictionary<string, Delegate>();

            private Stand(Type type) : base(type)
            {
                _type = type;
            }

            public static T Of<T>() where T : class
            {
                return (T)new Stand(typeof(T)).GetTransparentProxy();
            }

            public static Stand Get(object proxy)
            {
                return (Stand)RemotingServices.GetRealProxy(proxy);
            }

            public string TypeName { get; set; }

            public bool CanCastTo(Type fromType, object o)
            {
                return fromType.IsAssignableFrom(_type);
            }

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                var method = (MethodInfo)call.MethodBase;
                string name = method.Name;
                object result = null;
                lock (Values)
                {
                    if (name == "Equals") result = ReferenceEquals(GetTransparentProxy(), call.Args[0]);
                    else if (name == "GetHashCode") result = GetHashCode();
                    else if (name == "ToString") result = _type.Name;
                    else if (name.StartsWith("set_") && call.ArgCount == 1) Values[name.Substring(4)] = call.Args[0];
                    else if (name.StartsWith("get_") && call.ArgCount == 0) Values.TryGetValue(name.Substring(4), out result);
                    else if (name.StartsWith("add_")) { _events.TryGetValue(name.Substring(4), out var d); _events[name.Substring(4)] = Delegate.Combine(d, (Delegate)call.Args[0]); }
                    else if (name.StartsWith("remove_")) { _events.TryGetValue(name.Substring(7), out var d); _events[name.Substring(7)] = Delegate.Remove(d, (Delegate)call.Args[0]); }
                    else
                    {
                        Values.TryGetValue(name, out result);
                        if (result is Func<object[], object> function)
                            result = function(call.Args);
                    }
                }
                if (result == null && method.ReturnType.IsValueType && method.ReturnType != typeof(void))
                    result = Activator.CreateInstance(method.ReturnType);
                return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
            }
        }

        /// <summary>009's shared data with its folders under the test's own folder in place of Documents\WINTouch.</summary>
        private sealed class SharedData : FtaSharedDataService, IFtaSharedDataService
        {
            private readonly string _root;

            public SharedData(string root)
            {
                _root = root;
            }

            public new string WorkingOrdersPath => Path.Combine(_root, "WorkingOrders");
            public new string ResultsPath => Path.Combine(_root, "Results");
            public new string HttpLogsPath => Path.Combine(_root, "HttpLogs");
            string IFtaSharedDataService.WorkingOrdersPath => WorkingOrdersPath;
            string IFtaSharedDataService.ResultsPath => ResultsPath;
            string IFtaSharedDataService.HttpLogsPath => HttpLogsPath;
        }
    }
}
