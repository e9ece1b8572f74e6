/*
 * Tests the business-logic layer end to end against an in-process SNMP agent. One LoggedIn fixture
 * per class seeds the agent, starts it, points Caliburn's IoC at a fixed map of services, runs
 * InitApplication and Login, and starts the device manager; the tests then read what the Link
 * singleton has polled. The login and the agent are shared by every test of the class, so tests
 * that change agent values put the old ones back in finally. Reads arrive asynchronously, so
 * assertions go through Eventually, which polls for about twenty seconds.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using SnmpUnit;
using WmuxBusinessLogic;
using WmuxBusinessLogicCS.Utilites;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 019 WmuxBusinessLogic against the SNMP unit stand-in (stubs/SnmpUnit, in-process on a free UDP port
    /// of 127.0.0.1, a 2000-series point-to-point unit): the controller starts the application, logs in
    /// and detects the product; the Link singleton builds the ODU link manager, which reads
    /// the basic data and the monitor values; a site reflection writes the site name to the
    /// unit and reads it back. One login for the class: Link and the detector's SNMP service are
    /// process-wide. The runtime settings are a stand-in: RuntimeSettings holds WPF colours, which Mono
    /// cannot load.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class BusinessLogicTests : IClassFixture<BusinessLogicTests.LoggedIn>
    {
        private readonly LoggedIn _session;

        public BusinessLogicTests(LoggedIn session)
        {
            _session = session;
            // IoC.GetInstance is a static delegate, so another fixture in the same collection may
            // have replaced it since the login; setting it again makes this class's services
            // answer.
            session.UseServices();
        }

        [Fact]
        public void ControllerStartsTheApplicationLogsInAndDetectsTheProduct()
        {
            // These fields were filled by the fixture's callbacks. A null LoginError also means
            // the login answered within its 30-second wait.
            Assert.Null(_session.StartError);
            Assert.NotNull(_session.PreLogin);
            Assert.Null(_session.LoginError);
            // Settings is the Fake proxy, so ProjectType reads back only what the login wrote
            // through its setter; had nothing set it, it would read as the enum's default.
            Assert.Equal(GlobalConsts.eProjectType.Type2K, _session.Settings.ProjectType);
            Assert.True(_session.Controller.ProjectDetector.IsProjectDetected);
            Assert.Same(Link.GetLink(), _session.Controller.DataLayer);
        }

        [Fact]
        public void LinkReadsTheBasicDataAndTheMonitorValuesThroughTheOduLinkManager()
        {
            // The agent was created with the Product option set in the fixture; the manager built
            // after detection must be the 2000-series ODU one.
            Assert.IsType<CODULinkManager2000>(Link.DeviceManager);
            // Expected values are the fixture's seeds: sysLocation "Site A", link name "Link 7"
            // and RX power -55.
            Assert.True(Eventually(() => Link.LocalDeviceReflector.Name == "Site A"), "site name read");
            Assert.True(Eventually(() => Link.BasicDataObj.Details.LinkName == "Link 7"), "link name read");
            Assert.True(Eventually(() => Link.LocalMonitor.MonitorDataObj != null && Link.LocalMonitor.MonitorDataObj.RXPower == -55), "RSS read");
            // The unit's radio is active, so the manager's state machine has turned the link on (its
            // state is LinkOn or one of LinkOn's service substates).
            var manager = (CDeviceManagerBase)Link.DeviceManager;
            // Any of these states counts as on, because the state machine may already have moved
            // into one of LinkOn's service substates when the check runs.
            var linkOn = new[] { CBLStateMachine.StateID.SIDLinkOn, CBLStateMachine.StateID.SIDNoServices, CBLStateMachine.StateID.SIDEthernetOn, CBLStateMachine.StateID.SIDTDMOn, CBLStateMachine.StateID.SIDInstallOn };
            Assert.True(Eventually(() => linkOn.Contains((CBLStateMachine.StateID)manager.BLStateMachine.CurrentStateID)), "link on");
        }

        [Fact]
        public void SiteNameSetOnTheReflectionIsWrittenToTheUnitAndReadBack()
        {
            Assert.True(Eventually(() => Link.LocalDeviceReflector.Name == "Site A"), "site name read");
            // The change is made on the reflection first; setObjData then writes it, and the
            // agent's own value is checked before the polled read-back.
            Link.LocalDeviceReflector.SetLocationName("Roof B");
            Assert.True(Link.LocalDeviceReflector.setObjData());
            Assert.Equal("Roof B", _session.Unit.Get("sysLocation"));
            Assert.True(Eventually(() => Link.LocalDeviceReflector.Name == "Roof B"), "site name read back");
            // Other tests wait for "Site A", so the name is written back before this test ends.
            Link.LocalDeviceReflector.SetLocationName("Site A");
            Assert.True(Link.LocalDeviceReflector.setObjData());
        }

        [Fact]
        public void SlaveSsidOfThirtyEightCharactersIsShownWithoutTheMarker()
        {
            string ssid = _session.Unit.Get("winlink1000OduAirSSID");
            // This value is 38 characters long: an 8-character marker followed by 30 characters.
            // Only those 30 are expected in the shown SSID.
            _session.Unit.Set("winlink1000OduAirSSID", "SELUCREHLINK2027LINK2027LINK2027LINK20");
            try
            {
                Assert.True(Eventually(() => Link.BasicDataObj.Details.SSID == "LINK2027LINK2027LINK2027LINK20"), "SSID read");
            }
            finally
            {
                // The agent is shared by the class, so the previous SSID is restored even when the
                // wait fails.
                _session.Unit.Set("winlink1000OduAirSSID", ssid);
            }
        }

        [Fact]
        public void IduOfATwoFieldProductTypeIsLoaded()
        {
            // The unit's IDU: product type "IDU_MC" (no trunk count), with its revisions.
            string[] names = { "winlink1000IduAdmProductType", "winlink1000IduAdmHwRev", "winlink1000IduAdmSwRev" };
            // Takes a snapshot of the current values so the finally block can restore them.
            string[] values = names.Select(_session.Unit.Get).ToArray();
            string[] idu = { "IDU_MC", "1", "2.1" };
            for (int i = 0; i < names.Length; i++) _session.Unit.Set(names[i], idu[i]);
            try
            {
                // A product type with no trunk-count field must still let the IDU object load.
                Assert.True(Eventually(() => Link.LocalDeviceReflector.IDUObj.IsLoaded), "IDU read");
            }
            finally
            {
                for (int i = 0; i < names.Length; i++) _session.Unit.Set(names[i], values[i]);
            }
        }

        [Fact]
        public void ServicesShowTheTrunksOfTheReadThatTurnedEthernetOn()
        {
            string[] names = { "winlink1000IduSrvEthActive", "winlink1000IduSrvActiveTrunks", "winlink1000OduAirMstrSlv" };
            string[] values = names.Select(_session.Unit.Get).ToArray();
            // The unit is the link's master (1) and its far end the slave (2): trunks are read from the master.
            _session.Unit.Set(names[2], "1");
            _session.Unit.SetRemote(names[2], "2");
            // Going by the assertions, an EthActive value of 1 reads as Ethernet off (trunk count
            // -1) and 2 reads as on.
            _session.Unit.Set(names[0], "1");
            try
            {
                // Comparing the reflectors confirms that master detection picked the local site
                // before Ethernet is switched on.
                Assert.True(Eventually(() => Link.MasterSiteReflector == Link.LocalSiteReflector && Link.BasicDataObj.CurrentTrunksNbr == -1), "Ethernet off read from the master");
                // Ethernet on with two active trunks (mask 0b11), in one read.
                _session.Unit.Set(names[1], "3");
                _session.Unit.Set(names[0], "2");
                Assert.True(Eventually(() => Link.BasicDataObj.CurrentTrunksNbr == 2), "trunks read");
                // The trunk text starts with the count; here that is "2 x ".
                Assert.StartsWith("2 x ", Link.BasicDataObj.Details.Trunks);
            }
            finally
            {
                for (int i = 0; i < names.Length; i++) _session.Unit.Set(names[i], values[i]);
                // The remote master/slave value lives on the far-end side of the agent, so it is
                // restored separately.
                _session.Unit.SetRemote(names[2], values[2]);
            }
        }

        [Fact]
        public void ReceivedBytesCounterThatWrapsGivesARate()
        {
            // "--" is the text shown when no rate can be worked out; after the wrap a number is
            // expected instead.
            Assert.NotEqual("--", RateAfterWrap("winlink1000OduBridgeTpPortInBytes", CEthernetTraficCalculatorModel.TpPortInBytes));
        }

        [Fact]
        public void ReceivedFramesCounterThatWrapsGivesARateAtAFifteenSecondInterval()
        {
            int interval = Link.LinkManager.CLAdapter.BackgroundInterval;
            // As a login with a monitor interval of 15 s sets it.
            Link.LinkManager.CLAdapter.BackgroundInterval = 15000;
            try
            {
                Assert.NotEqual("--", RateAfterWrap("winlink1000OduBridgeTpPortInFrames", CEthernetTraficCalculatorModel.TpPortInFrames));
            }
            finally
            {
                Link.LinkManager.CLAdapter.BackgroundInterval = interval;
            }
        }

        [Fact]
        public void RateListsOfDifferentLengthsAreNotEqual()
        {
            // The lists differ in length, so the result must be false even though their common
            // prefix matches within the 0.5 tolerance.
            Assert.False(CEthernetTraficCalculatorModel.CompareArrays(new List<double> { 10, 20 }, new List<double> { 10, 20, 30 }, 0.5));
        }

        [Fact]
        public void SubBandWithoutDescriptionIsLeftOutButTheNextIsListed()
        {
            // The fixture gives sub-band 11 an empty description and sub-band 12 "5.8 GHz".
            // Waiting for 12 shows the loop went on past the skipped entry.
            Assert.True(Eventually(() => Link.LocalSiteReflector.ComboInfoList.ContainsKey("12")), "second sub-band listed");
            // Only 12 may be listed; 11 must be left out.
            Assert.Equal(new[] { "12" }, Link.LocalSiteReflector.ComboInfoList.Keys);
        }

        /// <summary>
        /// Matches the calculator's per-counter rate methods. The ref argument carries the
        /// counter's previous value from one read to the next.
        /// </summary>
        private delegate string CounterRate(CMonitorDataObj monitor, double delta, ref uint previous);

        /// <summary>
        /// The local rate of COUNTER as 011 ctlEthService2000 works it out, over three reads: the first
        /// sets the total-frames base, the second the counter's, and the third is read after the counter wrapped.
        /// </summary>
        private string RateAfterWrap(string counter, CounterRate rate)
        {
            // The three readings take the counter from 4294966000 to 4294967000 and then to 1000,
            // while total frames go 1000, 2000, 3000. Taken modulo 2^32, the last counter step is
            // 296 + 1000 = 1296.
            string[] names = { counter, "winlink1000OduAirTotalFrames" };
            string[] values = names.Select(_session.Unit.Get).ToArray();
            uint totalFrames = 0, previous = 0;
            string shown = null;
            try
            {
                foreach (string[] reading in new[] { new[] { "4294966000", "1000" }, new[] { "4294967000", "2000" }, new[] { "1000", "3000" } })
                {
                    for (int i = 0; i < names.Length; i++) _session.Unit.Set(names[i], reading[i]);
                    // Waiting for this reading's TotalFrames string makes sure each step works on
                    // its own poll and not on the previous one.
                    Assert.True(Eventually(() => Link.LocalMonitor.MonitorDataObj.TotalFrames == reading[1]), "counters read");
                    CMonitorDataObj monitor = Link.LocalMonitor.MonitorDataObj;
                    // totalFrames is passed by ref, so each call measures the delta from the
                    // previous reading; the first call only sets the base.
                    double delta = CEthernetTraficCalculatorModel.CalculateTotalFramesAndDelta(monitor.TotalFrames, Link.LinkManager.CLAdapter.BackgroundInterval, ref totalFrames);
                    // Only the rate from the third reading, the one taken after the wrap, is
                    // returned.
                    shown = rate(monitor, delta, ref previous);
                }
            }
            finally
            {
                // The counter and total frames go back to their old values so that later monitor
                // reads are not affected.
                for (int i = 0; i < names.Length; i++) _session.Unit.Set(names[i], values[i]);
            }
            return shown;
        }

        private static bool Eventually(Func<bool> condition)
        {
            // Makes 100 attempts with 200 ms between them, about twenty seconds in all, before
            // giving up.
            for (int i = 0; i < 100; i++)
            {
                try
                {
                    // A NullReferenceException counts as "not yet", because Link's objects may not
                    // be built when the first polls run.
                    if (condition()) return true;
                }
                catch (NullReferenceException)
                {
                }
                Thread.Sleep(200);
            }
            return false;
        }

        /// <summary>The unit, the services the program registers (as 004's bootstrapper does), and one login.</summary>
        public class LoggedIn : IDisposable
        {
            /// <summary>
            /// Maps each type to the service object IoC hands out for it. The map is filled in the
            /// constructor and read by UseServices' delegate.
            /// </summary>
            private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
            public readonly UnitAgent Unit;
            /// <summary>
            /// The settings object is a proxy whose properties store whatever is written to them;
            /// the constructor seeds its values directly.
            /// </summary>
            public readonly IRuntimeSettings Settings = Fake.Of<IRuntimeSettings>();
            public readonly CBLController Controller;
            public IPreLoginResult PreLogin;
            public string StartError;
            public string LoginError;

            public LoggedIn() : this(null)
            {
            }

            /// <param name="seed">Sets what the unit holds besides the common values, before the login reads it.</param>
            protected LoggedIn(Action<UnitAgent> seed)
            {
                // Port 0 lets the agent take a free port. The login reads it back from Unit.Port.
                Unit = new UnitAgent(new UnitOptions
                {
                    Port = 0,
                    MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                    Product = "odu2KIntegratedAntenna",
                    Rows = 3,
                    Verbose = Environment.GetEnvironmentVariable("UNIT_VERBOSE") != null
                });
                // The values are seeded before Start so that the first read of the login already
                // sees them.
                Unit.Set("winlink1000OduAdmSnmpAgentVersion", "20");
                Unit.Set("winlink1000OduAdmSnmpAgentMinorVersion", "97");
                // A radio-active session state is what lets the device manager's state machine
                // reach LinkOn.
                Unit.Set("winlink1000OduAirSesState", ((int)GlobalConsts.eLinkStatus.eRadioActive).ToString());
                Unit.Set("winlink1000OduAirRxPower", "-55");
                Unit.Set("sysLocation", "Site A");
                Unit.Set("winlink1000OduAdmLinkName", "Link 7");
                // Two sub-bands; the first lacks its description.
                Unit.Set("winlink1000OduAirComboNumberOfSubBands", "2");
                for (int band = 0; band < 2; band++)
                {
                    // Gives sub-band ids 11 and 12. Only index 0 gets an empty description.
                    Unit.Set("winlink1000OduAirComboSubBandId." + band, (11 + band).ToString());
                    Unit.Set("winlink1000OduAirComboSubBandDescription." + band, band == 0 ? "" : "5.8 GHz");
                    Unit.Set("winlink1000OduAirComboSubBandInstallFreq." + band, "5800");
                    Unit.Set("winlink1000OduAirComboSubBandAdminState." + band, "1");
                    Unit.Set("winlink1000OduAirComboSubBandInstallationAllowed." + band, "1");
                    Unit.Set("winlink1000OduAirComboFrequencyBandId." + band, "5");
                }
                // Lets a derived fixture add its own values after the common ones and before the
                // agent starts.
                if (seed != null) seed(Unit);
                Unit.Start();

                // Keys are property names without the "get_"/"set_" prefix, which is how
                // Fake.Invoke looks them up.
                var values = Fake.Get(Settings).Values;
                values["RecentIpAddresses"] = new List<string> { "127.0.0.1" };
                values["MonitorInterval"] = 2000;
                values["Timeout"] = 2000;
                values["LoginSnmpVersion"] = GlobalConsts.SnmpMode.V2;

                // InitApplication reads the product information from Application.StartupPath\Files\info.dat;
                // under the test host that folder is the host's own.
                string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
                Directory.CreateDirectory(files);
                // File.Copy throws when the target already exists, so the file is copied only on
                // the first run.
                if (!File.Exists(Path.Combine(files, "info.dat")))
                {
                    File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));
                }

                Controller = new CBLController();
                _services[typeof(IRuntimeSettings)] = Settings;
                // Registering the same proxy under ISwuSettings works only if its CanCastTo
                // accepts that interface.
                _services[typeof(ISwuSettings)] = Settings;
                _services[typeof(IDataAccess)] = Controller;
                _services[typeof(IServiceLocator)] = new ServiceLocator();
                _services[typeof(IDebugHsuMultiplier)] = new DebugHsuMultiplier();
                UseServices();

                var started = new ManualResetEvent(false);
                // The program's command line without options (the process's own is the test host's).
                Controller.InitApplication(new[] { "RENRELORManager.exe" }, e =>
                {
                    StartError = e.Error == null ? null : e.Error.Description;
                    PreLogin = e.Responce;
                    started.Set();
                });
                // Waits up to 10 seconds for the start callback to fill StartError and PreLogin.
                started.WaitOne(10000);

                var loggedIn = new ManualResetEvent(false);
                Controller.Login(new LoginParams
                {
                    IpAddress = "127.0.0.1",
                    OduEndPointPort = Unit.Port,
                    ReadOnlyCommunity = "public",
                    ReadWriteCommunity = "private",
                    UserType = GlobalConsts.eUserType.OPERATOR,
                    LoginSnmpVersion = GlobalConsts.SnmpMode.V2
                }, true, e =>
                {
                    // An error with no description still sets LoginError, so it cannot read as
                    // success.
                    LoginError = e.Error == null ? null : e.Error.Description ?? "error";
                    loggedIn.Set();
                });
                // If there is no answer within 30 seconds, LoginError is set so that the tests
                // fail on it.
                if (!loggedIn.WaitOne(30000))
                {
                    LoginError = "no login answer";
                }
                if (LoginError == null)
                {
                    // Polling starts only after a successful login. Every Link value the tests
                    // wait for comes from this work.
                    Link.DeviceManager.StartWork();
                }
            }

            public void UseServices()
            {
                // The key argument is ignored, and any unregistered type resolves to null.
                IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;
            }

            public void Dispose()
            {
                // Logs out before the agent is disposed, so that logout can still reach it.
                Controller.Logout();
                Unit.Dispose();
            }
        }

        /// <summary>The program's service locator (004's), for the one service the data layer asks of it.</summary>
        private sealed class ServiceLocator : IServiceLocator
        {
            private readonly AppAdministrationService _administration = new AppAdministrationService();

            public T ServiceFactory<T>() where T : class, IServiceFactory
            {
                // For any T that AppAdministrationService does not implement, `as` gives null.
                return _administration as T;
            }
        }

        /// <summary>Settings stand-in: properties keep what is set; unset ones read as their type's default.</summary>
        internal sealed class Fake : RealProxy, IRemotingTypeInfo
        {
            private readonly Type _type;
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            private readonly Dictionary<string, Delegate> _events = new Dictionary<string, Delegate>();

            private Fake(Type type) : base(type)
            {
                _type = type;
            }

            public static T Of<T>() where T : class
            {
                // Callers get the transparent proxy. Every call on it goes through Invoke below.
                return (T)new Fake(typeof(T)).GetTransparentProxy();
            }

            public static Fake Get(object proxy)
            {
                // Gets back this object from a proxy made by Of, so its Values can be seeded.
                return (Fake)RemotingServices.GetRealProxy(proxy);
            }

            public string TypeName { get; set; }

            public bool CanCastTo(Type fromType, object o)
            {
                // A cast succeeds only to an interface or base type that the proxied type itself
                // can be assigned to.
                return fromType.IsAssignableFrom(_type);
            }

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                var method = (MethodInfo)call.MethodBase;
                var name = method.Name;
                object result = null;
                // Locks the dictionaries, since the login and polling threads may reach the
                // settings while the test thread seeds them.
                lock (Values)
                {
                    // Equals is true only for the proxy itself, and GetHashCode is this
                    // RealProxy's own hash.
                    if (name == "Equals") result = ReferenceEquals(GetTransparentProxy(), call.Args[0]);
                    else if (name == "GetHashCode") result = GetHashCode();
                    else if (name.StartsWith("set_") && call.ArgCount == 1) Values[name.Substring(4)] = call.Args[0];
                    else if (name.StartsWith("get_") && call.ArgCount == 0) Values.TryGetValue(name.Substring(4), out result);
                    else if (name.StartsWith("add_"))
                    {
                        _events.TryGetValue(name.Substring(4), out var added);
                        // Handlers are combined into a per-event delegate, so add and remove stay
                        // balanced.
                        _events[name.Substring(4)] = Delegate.Combine(added, (Delegate)call.Args[0]);
                    }
                    else if (name.StartsWith("remove_"))
                    {
                        _events.TryGetValue(name.Substring(7), out var removed);
                        _events[name.Substring(7)] = Delegate.Remove(removed, (Delegate)call.Args[0]);
                    }
                }
                // A value-type return with nothing stored gets its default, for example 0 for an
                // int, instead of a null that the proxy could not unbox.
                if (result == null && method.ReturnType.IsValueType && method.ReturnType != typeof(void))
                {
                    result = Activator.CreateInstance(method.ReturnType);
                }
                // The method returns its result with no out arguments. Calls that match no rule
                // above return null, or a default for value types.
                return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}
