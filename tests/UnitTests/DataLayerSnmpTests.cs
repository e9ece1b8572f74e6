using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Reflection.Emit;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using Caliburn.Micro;
using SnmpUnit;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Services;
using WmuxDALIntefaces.SiteSurveyor;
using WmuxSnmpMng;
using Xunit;

namespace System.Runtime.CompilerServices
{
    /// <summary>Marks a module initializer (C# 9); net48 does not declare the attribute.</summary>
    [AttributeUsage(AttributeTargets.Method, Inherited = false)]
    internal sealed class ModuleInitializerAttribute : Attribute
    {
    }
}

namespace UnitTests
{
    /// <summary>
    /// 009's sector and point-to-point data layers (shared/parts/009.md §2) against the
    /// SNMP unit stand-in on 127.0.0.1, wired as 019's CBLController does at login: 012's adapter with
    /// the product prefixes of info.dat, the detection read of sysObjectID, then the data layer created
    /// and started with Init(adapter), which builds its own 008 CBLService. The runtime settings, the
    /// IDataAccess and the other services the layers fetch from IoC are stand-ins of their 005
    /// interfaces (004/019 register the real ones).
    /// </summary>
    public partial class DataLayerSnmpTests : IDisposable
    {
        private const int Wait = 20000;
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        private readonly Info _previousInfo = GlobalConsts.m_Info;
        private readonly List<IDisposable> _cleanUp = new List<IDisposable>();
        private readonly List<ILocalDeviceMonitorData> _monitor = new List<ILocalDeviceMonitorData>();

        public DataLayerSnmpTests()
        {
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;
        }

        public void Dispose()
        {
            foreach (IDisposable item in Enumerable.Reverse(_cleanUp))
                item.Dispose();
            IoC.GetInstance = _previousGetInstance;
            GlobalConsts.m_Info = _previousInfo;
        }

        [Fact]
        public void SectorDataLayerDetectsTheBaseUnitAndReadsItsMonitor()
        {
            UnitAgent unit = Unit();
            CBLCommunicationAdapter adapter = Login(unit, GlobalConsts.SubProjectTypes.PMP_ProjectType);
            var layer = new SectorDataLayer();
            Start(layer, adapter, "Sector");

            // Detected: the agent stage read the unit's release and state, and the base unit's state
            // machine went on air.
            Until(() => layer.Bts != null && layer.Bts.StateMachine.CurrentStateID == (int)BtsEventID.TransceivingOn, "base unit on air");
            Assert.Equal(3315, layer.Bts.AgentVersion);
            Assert.Equal(BLConsts.eBtsStates.transceiving, layer.Bts.Status);
            Assert.True(layer.Bts.IsAccessible);

            // Its monitor record, read again on each monitor cycle.
            Until(() => Monitored("5800"), "monitor data");
            lock (_monitor) Assert.Equal(BLConsts.eBtsStates.transceiving, _monitor.Last().LinkState);
            unit.Set("BtsMonitorComp", MonitorRecord(7, 5200));
            Until(() => Monitored("5200"), "next monitor data");
        }

        [Fact]
        public void PointToPointDataLayerDetectsTheLocalUnitAndReadsItsMonitor()
        {
            UnitAgent unit = Unit();
            CBLCommunicationAdapter adapter = Login(unit, GlobalConsts.SubProjectTypes.PTP);
            var layer = new PointToPointDataLayer<IBtsPtp>(adapter);
            Start(layer, adapter, "PtpDataLayer");

            Until(() => layer.Bts.StateMachine.CurrentStateID == (int)BtsEventID.TransceivingOn, "local unit on air");
            Assert.Same(layer.Bts, layer.LocalDevice);
            Assert.Equal(3315, layer.Bts.AgentVersion);
            Assert.Equal(BLConsts.eBtsStates.transceiving, layer.Bts.Status);

            Until(() => Monitored("5800"), "monitor data");
            lock (_monitor) Assert.True(_monitor.Last().IsBtsLocal);
            unit.Set("BtsMonitorComp", MonitorRecord(7, 5200));
            Until(() => Monitored("5200"), "next monitor data");
        }

        // ---- the unit and the login ----

        /// <summary>A base unit of release 4.9.75 (agent version 33.15), on air, at 5800 MHz.</summary>
        private UnitAgent Unit()
        {
            var unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Product = "oduHBSIntegratedAntenna"
            });
            unit.Set("MajorAgentVersion", "33");
            unit.Set("MinorAgentversion", "15");
            unit.Set("BtsState", "7");
            unit.Set("BtsMonitorComp", MonitorRecord(7, 5800));
            unit.Start();
            _cleanUp.Add(unit);
            return unit;
        }

        /// <summary>A base unit's compressed monitor record: byte 16 its state, bytes 17..20 its frequency (big-endian).</summary>
        private static string MonitorRecord(int state, int frequency)
        {
            var record = new byte[84];
            record[16] = (byte)state;
            record[17] = (byte)(frequency >> 24);
            record[18] = (byte)(frequency >> 16);
            record[19] = (byte)(frequency >> 8);
            record[20] = (byte)frequency;
            return "0x" + BitConverter.ToString(record).Replace("-", string.Empty);
        }

        /// <summary>
        /// What 019's CBLController does before it creates a data layer: the product information, the
        /// settings of the login, 012's adapter (CreateBlParams) and the detection read of sysObjectID.
        /// </summary>
        private CBLCommunicationAdapter Login(UnitAgent unit, GlobalConsts.SubProjectTypes subProject)
        {
            ProductInfo();
            IRuntimeSettings settings = Stand.Of<IRuntimeSettings>();
            Dictionary<string, object> values = Stand.Get(settings).Values;
            values["IpAddress"] = "127.0.0.1";
            values["ReadOnlyCommunity"] = "public";
            values["ReadWriteCommunity"] = "private";
            values["SnmpWorkingMode"] = GlobalConsts.SnmpMode.V2;
            values["SubProjectType"] = subProject;
            values["MonitorInterval"] = 1000;
            values["Timeout"] = 2000;
            values["SectorMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            values["LinkMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            _services[typeof(IRuntimeSettings)] = settings;

            IOutFile outFile = Stand.Of<IOutFile>();
            Stand.Get(outFile).Values["GetFileWriter"] = (Func<object[], object>)(args => outFile);
            IDataAccess dataAccess = Stand.Of<IDataAccess>();
            Stand.Get(dataAccess).Values["OutFileWriter"] = outFile;
            Stand.Get(dataAccess).Values["MpTrapCatcherManager"] = Stand.Of<IMpTrapCollection>();
            _services[typeof(IDataAccess)] = dataAccess;
            _services[typeof(IServiceLocator)] = new Locator(Stand.Of<IAppAdministrationService>());
            _services[typeof(IDebugHsuMultiplier)] = Stand.Of<IDebugHsuMultiplier>();

            Info info = GlobalConsts.m_Info;
            var adapter = new CBLCommunicationAdapter(new SBLControllerParams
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
            });
            _cleanUp.Add(adapter);

            // The detector's read: the unit's product id names its family (the base units').
            SNMPVariables detected = null;
            Assert.Equal(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError, adapter.GetData(new List<string> { "sysObjectID|0" },
                GlobalConsts.eCommunityType.Local, GlobalConsts.eBusinessLogicTypes.Other, ref detected));
            GlobalConsts.eProjectType project = adapter.GetMyProjectType(detected[0].Value);
            Assert.Equal(GlobalConsts.eProjectType.TypeBTS, project);
            values["ProjectType"] = project;
            adapter.ProjectType = project;
            return adapter;
        }

        /// <summary>The product information (Files/info.dat) that CBLController.InitApplication loads.</summary>
        private static void ProductInfo()
        {
            // Info reads Application.StartupPath\Files\info.dat; under the test host that folder may be the host's own.
            string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
            Directory.CreateDirectory(files);
            if (!File.Exists(Path.Combine(files, "info.dat")))
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));
            bool failed = true;
            GlobalConsts.eErrorsNumbers error = GlobalConsts.eErrorsNumbers.eInfoNewFailure;
            GlobalConsts.m_Info = new Info(GlobalConsts.WmuxCompanyInfoName.Split(' ')[0], ref failed, ref error);
            Assert.False(failed, error.ToString());
        }

        /// <summary>CBLController.CreateDataLayer: the layer becomes IDataAccess's, then Init(adapter).</summary>
        private void Start(CDataLayerBase layer, ICommunicationAdapter adapter, string dataAccessProperty)
        {
            Dictionary<string, object> dataAccess = Stand.Get(_services[typeof(IDataAccess)]).Values;
            dataAccess["DataLayer"] = layer;
            dataAccess[dataAccessProperty] = layer;
            layer.MoitorDataUpdated += data => { lock (_monitor) _monitor.Add(data); };
            _cleanUp.Add(layer);
            layer.Init(adapter);
        }

        private bool Monitored(string frequency)
        {
            lock (_monitor)
                return _monitor.Any(data => data.Frequency == frequency);
        }

        private static void Until(Func<bool> condition, string what)
        {
            DateTime end = DateTime.UtcNow.AddMilliseconds(Wait);
            while (!condition())
            {
                Assert.True(DateTime.UtcNow < end, what + " within " + Wait + " ms");
                Thread.Sleep(50);
            }
        }

        /// <summary>004's ServiceLocator for the one factory the data layers ask of it.</summary>
        private sealed class Locator : IServiceLocator
        {
            private readonly IAppAdministrationService _administration;

            public Locator(IAppAdministrationService administration)
            {
                _administration = administration;
            }

            public T ServiceFactory<T>() where T : class, IServiceFactory
            {
                return _administration as T;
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
    }

    /// <summary>
    /// The WPF types that the data layers' own types name: Color (PresentationCore) and MessageBoxResult
    /// (PresentationFramework) in 005's IRuntimeSettings, and the value-converter interfaces
    /// (PresentationFramework) of the converters that 009's monitor-file helpers hold. Mono has no WPF:
    /// without them no settings object and no data layer can be made. With them, the types that 004's
    /// bootstrapper and the Caliburn stand-in's BootstrapperBase name in their fields and overrides
    /// (Application, StartupEventArgs, DispatcherUnhandledExceptionEventArgs), so that 004's container
    /// can be configured (MainProgramStartTests). They are offered to the assemblies that name them
    /// (WmuxCommonCS, WmuxDALCommon, Caliburn.Micro, RENRELORManager) only, and from the start, because Mono
    /// remembers an assembly that once failed to load (the runtime then stops at the settings). Where
    /// WPF is installed the real assemblies load and this is never asked.
    /// </summary>
    internal static class WpfTypesForMono
    {
        private static readonly Dictionary<string, Assembly> Made = new Dictionary<string, Assembly>();

        [System.Runtime.CompilerServices.ModuleInitializer]
        internal static void Offer()
        {
            AppDomain.CurrentDomain.AssemblyResolve += Resolve;
        }

        private static Assembly Resolve(object sender, ResolveEventArgs e)
        {
            string name = new AssemblyName(e.Name).Name;
            string by = e.RequestingAssembly == null ? null : e.RequestingAssembly.GetName().Name;
            if ((name != "PresentationCore" && name != "PresentationFramework" && name != "WindowsBase") || (by != "WmuxCommonCS" && by != "WmuxDALCommon" && by != "Caliburn.Micro" && by != "RENRELORManager" && by != "BrireNor" && by != "BraveRo" && by != "PelveTro"))
                return null;
            lock (Made)
            {
                if (!Made.TryGetValue(name, out Assembly assembly))
                    Made[name] = assembly = Make(name);
                return assembly;
            }
        }

        private static Assembly Make(string name)
        {
            AssemblyBuilder assembly = AppDomain.CurrentDomain.DefineDynamicAssembly(new AssemblyName(name) { Version = new Version(4, 0, 0, 0) }, AssemblyBuilderAccess.Run);
            ModuleBuilder module = assembly.DefineDynamicModule(name);
            if (name == "WindowsBase")
                module.DefineType("System.Windows.Threading.DispatcherUnhandledExceptionEventArgs", TypeAttributes.Public, typeof(EventArgs)).CreateType();
            else if (name == "PresentationCore")
            {
                TypeBuilder color = module.DefineType("System.Windows.Media.Color", TypeAttributes.Public | TypeAttributes.Sealed | TypeAttributes.SequentialLayout, typeof(ValueType));
                foreach (string channel in new[] { "A", "R", "G", "B" })
                    color.DefineField(channel, typeof(byte), FieldAttributes.Public);
                color.CreateType();
                Enum(module, "System.Windows.Visibility", "Visible", 0, "Hidden", 1, "Collapsed", 2); // 018 HssEnumsConverter (the diagnostics' HSS lines)
            }
            else
            {
                EnumBuilder result = module.DefineEnum("System.Windows.MessageBoxResult", TypeAttributes.Public, typeof(int));
                result.DefineLiteral("None", 0);
                result.DefineLiteral("OK", 1);
                result.DefineLiteral("Cancel", 2);
                result.DefineLiteral("Yes", 6);
                result.DefineLiteral("No", 7);
                result.CreateType();
                // 006 VxWorksRestoreViewModel ends the program after a restore: Application.Current.Shutdown() (here a new one, and nothing).
                TypeBuilder application = module.DefineType("System.Windows.Application", TypeAttributes.Public);
                ILGenerator current = application.DefineMethod("get_Current", MethodAttributes.Public | MethodAttributes.Static, application, Type.EmptyTypes).GetILGenerator();
                current.Emit(OpCodes.Newobj, application.DefineDefaultConstructor(MethodAttributes.Public));
                current.Emit(OpCodes.Ret);
                application.DefineMethod("Shutdown", MethodAttributes.Public, typeof(void), Type.EmptyTypes).GetILGenerator().Emit(OpCodes.Ret);
                application.CreateType();
                module.DefineType("System.Windows.StartupEventArgs", TypeAttributes.Public, typeof(EventArgs)).CreateType();
                Enum(module, "System.Windows.MessageBoxButton", "OK", 0, "OKCancel", 1, "YesNoCancel", 3, "YesNo", 4);
                Enum(module, "System.Windows.MessageBoxImage", "None", 0, "Error", 16, "Question", 32, "Warning", 48, "Information", 64);
                Converter(module, "System.Windows.Data.IValueConverter", typeof(object));
                Converter(module, "System.Windows.Data.IMultiValueConverter", typeof(object[]));
                // 016's HSU list (SelectorPresenterViewModel) filters CollectionViewSource.GetDefaultView of its children: a view stand-in.
                Type view = Type.GetType("System.ComponentModel.ICollectionView, WindowsBase, Version=4.0.0.0, Culture=neutral, PublicKeyToken=31bf3856ad364e35");
                TypeBuilder views = module.DefineType("System.Windows.Data.CollectionViewSource", TypeAttributes.Public);
                FieldBuilder make = views.DefineField("Make", typeof(Func<object>), FieldAttributes.Public | FieldAttributes.Static);
                ILGenerator il = views.DefineMethod("GetDefaultView", MethodAttributes.Public | MethodAttributes.Static, view, new[] { typeof(object) }).GetILGenerator();
                il.Emit(OpCodes.Ldsfld, make);
                il.Emit(OpCodes.Callvirt, typeof(Func<object>).GetMethod("Invoke"));
                il.Emit(OpCodes.Castclass, view);
                il.Emit(OpCodes.Ret);
                MethodInfo fake = typeof(BusinessLogicTests.Fake).GetMethod("Of").MakeGenericMethod(view);
                views.CreateType().GetField("Make").SetValue(null, new Func<object>(() => fake.Invoke(null, null)));
            }
            return assembly;
        }

        private static void Enum(ModuleBuilder module, string name, params object[] literals)
        {
            EnumBuilder type = module.DefineEnum(name, TypeAttributes.Public, typeof(int));
            for (int i = 0; i < literals.Length; i += 2)
                type.DefineLiteral((string)literals[i], literals[i + 1]);
            type.CreateType();
        }

        /// <summary>object Convert(value(s), Type, object, CultureInfo); ConvertBack(object, Type or Type[], object, CultureInfo).</summary>
        private static void Converter(ModuleBuilder module, string name, Type values)
        {
            TypeBuilder type = module.DefineType(name, TypeAttributes.Public | TypeAttributes.Interface | TypeAttributes.Abstract);
            const MethodAttributes abstractMethod = MethodAttributes.Public | MethodAttributes.Abstract | MethodAttributes.Virtual | MethodAttributes.HideBySig | MethodAttributes.NewSlot;
            type.DefineMethod("Convert", abstractMethod, typeof(object), new[] { values, typeof(Type), typeof(object), typeof(CultureInfo) });
            type.DefineMethod("ConvertBack", abstractMethod, values, new[] { typeof(object), values == typeof(object) ? typeof(Type) : typeof(Type[]), typeof(object), typeof(CultureInfo) });
            type.CreateType();
        }
    }
}
