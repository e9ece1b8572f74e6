using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using SnmpUnit;
using WmuxBusinessLogic;
using WmuxBusinessLogicCS.Utilites;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALImpl.Classes.Managers;
using WmuxDALIntefaces;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Interfaces;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 019's CBLController.InitApplication + Login against stubs/SnmpUnit for each product
    /// kind the SNMP manager detects, as LoginFlowTests runs it for the sector base unit.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class DeviceKindsLoginTests : IDisposable
    {
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        /// <summary>
        /// Captured when the instance is built, before LogIn replaces IoC.GetInstance, so Dispose
        /// can put the earlier resolver back for later tests.
        /// </summary>
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        private readonly IRuntimeSettings _settings = BusinessLogicTests.Fake.Of<IRuntimeSettings>();
        private readonly CBLController _controller = new CBLController();
        /// <summary>
        /// Null until LogIn runs; a test that stops the unit itself also sets this to null so
        /// Dispose does not dispose it a second time.
        /// </summary>
        private UnitAgent _unit;

        public void Dispose()
        {
            _controller.Logout();
            if (_unit != null) _unit.Dispose();
            IoC.GetInstance = _previousGetInstance;
        }

        [Fact]
        public void SectorBaseUnitReachesTheSectorDataLayer()
        {
            Assert.IsType<SectorDataLayer>(LogIn("oduHBSIntegratedAntenna"));
        }

        [Fact]
        public void HsuWithADotThreeProductIdReachesTheHsuDataLayer()
        {
            Assert.IsType<CpeDataLayer>(LogIn("oduHSUEmbeddedAntenna"));
        }

        [Fact]
        public void IsuReachesTheSyncDataLayer()
        {
            Assert.IsType<SyncDataLayer<IInternetSyncDevice>>(LogIn("hssISU"));
        }

        [Fact]
        public void GsuReachesTheSyncDataLayer()
        {
            Assert.IsType<SyncDataLayer<IGeoposiotionSyncDevice>>(LogIn("hssGSU"));
        }

        [Fact]
        public void GssReachesTheLink()
        {
            Assert.IsType<Link>(LogIn("oduGSUExternalAntenna"));
        }

        [Fact]
        public void StoppedUnitRaisesTheDisconnection()
        {
            LogIn("oduHBSIntegratedAntenna");
            Assert.True(_controller.IsConnected);
            var disconnected = new ManualResetEvent(false);
            // 004's shell reconnects on this change of IsConnected.
            _controller.PropertyChanged += (s, e) => { if (e.PropertyName == "IsConnected" && !_controller.IsConnected) disconnected.Set(); };
            _unit.Dispose();
            _unit = null;
            // Allows up to 60000 ms for the controller to notice that the agent is gone.
            Assert.True(disconnected.WaitOne(60000), "disconnection raised");
        }

        [Fact]
        public void RadiusLoginFinishesAndARenewalKeepsTheSession()
        {
            // 008's telnet RADIUS login calls the unit's telnet port.
            using (var telnet = new TelnetUnit.UnitServer(23, TelnetUnit.UnitServer.DefaultPassword))
            {
                // The same name and password are then passed to LogIn, which sends them as
                // SnmpUserName and SnmpPassword.
                telnet.RadiusUsers["radius-user"] = "radius-password";
                telnet.Start();
                // Set before LogIn so that Login takes the telnet authentication path through the
                // server on port 23.
                BusinessLogicTests.Fake.Get(_settings).Values["IsTelnetAuthenticationRequired"] = true;
                Assert.IsType<SectorDataLayer>(LogIn("oduHBSIntegratedAntenna", "radius-user", "radius-password"));
                Assert.True(_settings.IsRadiusAuthenticationActive);

                // What the data layer's renewal timer runs when the session's timeout (less 30 s) comes.
                telnet.RadiusSessionTimeout = 900;
                // Called by reflection because the method is non-public, with null as its single
                // argument. With a 900 s session timeout the expected stored value is (900 - 30) s
                // = 870 s, kept in milliseconds as 870000.
                typeof(CDataLayerBase).GetMethod("RenewTelnetSession", BindingFlags.NonPublic | BindingFlags.Instance).Invoke(_controller.DataLayer, new object[] { null });
                // Polls for at most 100 × 100 ms = 10 s, because the renewal may complete on
                // another thread.
                for (int i = 0; i < 100 && _settings.RadiusSessionTimeOut != 870000; i++) Thread.Sleep(100);
                Assert.Equal(870000, _settings.RadiusSessionTimeOut);
                Assert.True(_controller.IsConnected);
            }
        }

        /// <summary>Starts the unit as the product, the application, and logs in (SNMPv2c, operator).</summary>
        private IUserDataLayer LogIn(string product, string user = null, string password = null)
        {
            // Port 0 leaves the agent to pick a free port, which Login then reads back through
            // _unit.Port.
            _unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Product = product
            });
            // Set before Start so the agent already reports these values on its first reply.
            _unit.Set("MajorAgentVersion", "33");
            _unit.Set("MinorAgentversion", "15");
            _unit.Start();

            var values = BusinessLogicTests.Fake.Get(_settings).Values;
            values["RecentIpAddresses"] = new List<string> { "127.0.0.1" };
            values["MonitorInterval"] = 2000;
            values["Timeout"] = 2000;
            values["SectorMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            values["LinkMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            // The product information is read from Files\info.dat under Application.StartupPath,
            // which under a test host is not the test's base directory; the file is copied there
            // only if it is absent.
            string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
            Directory.CreateDirectory(files);
            if (!File.Exists(Path.Combine(files, "info.dat")))
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));
            _services[typeof(IRuntimeSettings)] = _settings;
            _services[typeof(ISwuSettings)] = _settings;
            // The controller itself is registered, so any code that resolves IDataAccess through
            // IoC gets this same controller.
            _services[typeof(IDataAccess)] = _controller;
            _services[typeof(IServiceLocator)] = new WmuxLogin.ServiceLocator();
            _services[typeof(IDebugHsuMultiplier)] = new DebugHsuMultiplier();
            // The key is ignored, and a type that is not registered resolves to null instead of
            // throwing.
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;

            // Answer waits for the callback; a null Error means InitApplication succeeded, which
            // has to happen before Login.
            Assert.Null(LoginFlowTests.Answer<IPreLoginResult>(done => _controller.InitApplication(new[] { "RENRELORManager.exe" }, new ResultCallback<IPreLoginResult>(done))).Error);
            _settings.UserType = GlobalConsts.eUserType.OPERATOR;
            _settings.LoginSnmpVersion = GlobalConsts.SnmpMode.V2;
            AsyncResponceEventArgs<ILoginResult> login = LoginFlowTests.Answer<ILoginResult>(done => _controller.Login(new LoginParams
            {
                IpAddress = "127.0.0.1",
                OduEndPointPort = _unit.Port,
                ReadOnlyCommunity = "public",
                ReadWriteCommunity = "private",
                SnmpUserName = user,
                SnmpPassword = password,
                UserType = GlobalConsts.eUserType.OPERATOR,
                LoginSnmpVersion = GlobalConsts.SnmpMode.V2
            }, true, done));
            Assert.Null(login.Error);
            return _controller.DataLayer;
        }
    }
}
