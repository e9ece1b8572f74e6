using System;
using System.Collections.Generic;
using System.IO;
using System.Threading;
using Caliburn.Micro;
using LogoFX.Async;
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
    /// The main program's login flow below WPF (004 PelveTroViewModel: OnViewLoaded, ProcessLogon,
    /// ProcessLogonCallback, ActivateMainScreen), run as the shell runs it against a sector base unit
    /// (stubs/SnmpUnit, oduHBSIntegratedAntenna, on a free UDP port of 127.0.0.1): IDataAccess (019's
    /// CBLController, as 004's bootstrapper registers it, with 004's ServiceLocator) starts the
    /// application, logs in, and on an invalid read-write community continues read-only; the data layer
    /// it creates is the one ActivateMainScreen picks the main screen by (Sector: the sector main screen,
    /// IMainScreenPtMp). The runtime settings are a stand-in: 019's RuntimeSettings holds WPF colours.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class LoginFlowTests : IDisposable
    {
        private const int Wait = 30000;
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        private readonly IRuntimeSettings _settings = BusinessLogicTests.Fake.Of<IRuntimeSettings>();
        private readonly CBLController _controller = new CBLController();
        private readonly UnitAgent _unit;

        public LoginFlowTests()
        {
            _unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Product = "oduHBSIntegratedAntenna",
                Verbose = Environment.GetEnvironmentVariable("UNIT_VERBOSE") != null,
                Users = { "sha1user:sha1secret:sha:aes", "md5user:md5secret:md5:des" }
            });
            _unit.Set("MajorAgentVersion", "33");
            _unit.Set("MinorAgentversion", "15");
            _unit.Set("BtsState", "7");
            _unit.Start();

            var values = BusinessLogicTests.Fake.Get(_settings).Values;
            values["RecentIpAddresses"] = new List<string> { "127.0.0.1" };
            values["MonitorInterval"] = 2000;
            values["Timeout"] = 2000;
            values["SectorMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            values["LinkMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();

            // InitApplication reads the product information from Application.StartupPath\Files\info.dat;
            // under the test host that folder is the host's own.
            string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
            Directory.CreateDirectory(files);
            if (!File.Exists(Path.Combine(files, "info.dat")))
            {
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));
            }

            // What PelveTroBootstrapper.OnConfigure registers and the login flow asks for.
            _services[typeof(IRuntimeSettings)] = _settings;
            _services[typeof(ISwuSettings)] = _settings;
            _services[typeof(IDataAccess)] = _controller;
            _services[typeof(IServiceLocator)] = new WmuxLogin.ServiceLocator();
            _services[typeof(IDebugHsuMultiplier)] = new DebugHsuMultiplier();
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;

            // PelveTroViewModel.OnViewLoaded: the program's command line without options.
            AsyncResponceEventArgs<IPreLoginResult> started = Answer<IPreLoginResult>(done => _controller.InitApplication(new[] { "RENRELORManager.exe" }, new ResultCallback<IPreLoginResult>(done)));
            Assert.Null(started.Error);
            Assert.True(started.Responce.WithLogin);
        }

        public void Dispose()
        {
            _controller.Logout();
            _unit.Dispose();
            IoC.GetInstance = _previousGetInstance;
        }

        [Fact]
        public void LoginToASectorBaseUnitCreatesTheSectorDataLayer()
        {
            AsyncResponceEventArgs<ILoginResult> login = Answer<ILoginResult>(done => _controller.Login(Params("private"), true, done));

            Assert.Null(login.Error);
            Assert.Equal(GlobalConsts.eProjectType.TypeBTS, _settings.ProjectType);
            // ActivateMainScreen's first choice: the sector main screen, on the base unit of the layer.
            Assert.NotNull(_controller.Sector);
            Assert.IsType<WmuxDALImpl.SectorDataLayer>(_controller.DataLayer);
            Assert.True(Eventually(() => _controller.Sector.Bts != null && _controller.Sector.Bts.Status == BLConsts.eBtsStates.transceiving), "base unit read");
            Assert.False(_settings.IsReadOnlyMode);
        }

        [Fact]
        public void InvalidWriteCommunityIsReportedAndTheLoginContinuesReadOnly()
        {
            AsyncResponceEventArgs<ILoginResult> login = Answer<ILoginResult>(done => _controller.Login(Params("wrong"), true, done));

            // ProcessLogonCallback's first branch: this message offers read-only; no data layer yet.
            Assert.NotNull(login.Error);
            Assert.Equal(GlobalConsts.WmuxInValidReadWriteCommunity, login.Error.Description);
            Assert.Null(_controller.DataLayer);

            AsyncResponceEventArgs<ILoginResult> continued = Answer<ILoginResult>(done => _controller.ContinueLogin(new ContinueLoginParams { ReadOnly = true }, done));

            Assert.Null(continued.Error);
            Assert.True(_settings.IsReadOnlyMode);
            Assert.NotNull(_controller.Sector);
            Assert.True(Eventually(() => _controller.Sector.Bts != null && _controller.Sector.Bts.Status == BLConsts.eBtsStates.transceiving), "base unit read");
        }

        /// <summary>
        /// SNMPv3, the program's default login, with either user (the login form's second
        /// authentication choice, DES, is SHA-1): the unit answers the detector's write test and the
        /// sector screen opens read-write; a wrong password gets no answer and the login is refused.
        /// </summary>
        [Fact]
        public void SnmpV3LoginsOpenTheSectorReadWriteAndAWrongPasswordIsRefused()
        {
            AsyncResponceEventArgs<ILoginResult> sha1 = Answer<ILoginResult>(done => _controller.Login(Params(null, "sha1user", "sha1secret", GlobalConsts.AuthenticationMode.DES, GlobalConsts.SnmpV3PrivacyMode.AES), true, done));
            Assert.Null(sha1.Error);
            Assert.IsType<WmuxDALImpl.SectorDataLayer>(_controller.DataLayer);
            Assert.False(_settings.IsReadOnlyMode);
            _controller.Logout();

            AsyncResponceEventArgs<ILoginResult> md5 = Answer<ILoginResult>(done => _controller.Login(Params(null, "md5user", "md5secret", GlobalConsts.AuthenticationMode.MD5, GlobalConsts.SnmpV3PrivacyMode.DES), true, done));
            Assert.Null(md5.Error);
            Assert.True(Eventually(() => _controller.Sector.Bts != null && _controller.Sector.Bts.Status == BLConsts.eBtsStates.transceiving), "base unit read");
            Assert.False(_settings.IsReadOnlyMode);
            _controller.Logout();

            AsyncResponceEventArgs<ILoginResult> wrong = Answer<ILoginResult>(done => _controller.Login(Params(null, "md5user", "wrongsecret", GlobalConsts.AuthenticationMode.MD5, GlobalConsts.SnmpV3PrivacyMode.DES), true, done));
            Assert.NotNull(wrong.Error);
            Assert.Null(_controller.DataLayer);
        }

        /// <summary>
        /// The login form (004 LoginScreenViewModel.OnActivate) opens with the user type and SNMP
        /// version that the settings keep: an observer (what a read-only login leaves) over SNMPv1
        /// stays an observer, with its read-write community closed.
        /// </summary>
        [Fact]
        public void LoginFormOpensWithTheSavedUserType()
        {
            _settings.LoginSnmpVersion = GlobalConsts.SnmpMode.V1;
            _settings.UserType = GlobalConsts.eUserType.READ_ONLY;
            var form = new WmuxLogin.Shell.ViewModels.LoginScreenViewModel();

            ((IActivate)form).Activate();

            Assert.Equal(GlobalConsts.eUserType.READ_ONLY, form.UserType);
            Assert.False(form.IsRwEnabled);
            Assert.True(form.IsUserTypeEnabled);
        }

        /// <summary>
        /// The login form's parameters (LoginScreenViewModel → ProcessLogon), SNMPv2c or (with a user)
        /// SNMPv3, stored in the settings as ProcessLogon's UpdateSettings does before it calls Login.
        /// </summary>
        private LoginParams Params(string writeCommunity, string user = null, string password = null,
            GlobalConsts.AuthenticationMode authentication = GlobalConsts.AuthenticationMode.None, GlobalConsts.SnmpV3PrivacyMode privacy = GlobalConsts.SnmpV3PrivacyMode.None)
        {
            var version = user == null ? GlobalConsts.SnmpMode.V2 : GlobalConsts.SnmpMode.V3;
            _settings.UserType = GlobalConsts.eUserType.OPERATOR;
            _settings.LoginSnmpVersion = version;
            _settings.SnmpUserName = user;
            _settings.SnmpPassword = password;
            _settings.AuthenticationMode = authentication;
            _settings.PrivacyMode = privacy;
            return new LoginParams
            {
                IpAddress = "127.0.0.1",
                OduEndPointPort = _unit.Port,
                ReadOnlyCommunity = "public",
                ReadWriteCommunity = writeCommunity,
                SnmpUserName = user,
                SnmpPassword = password,
                UserType = GlobalConsts.eUserType.OPERATOR,
                LoginSnmpVersion = version,
                AuthenticationMode = authentication,
                PrivacyMode = privacy
            };
        }

        internal static AsyncResponceEventArgs<T> Answer<T>(Action<Action<AsyncResponceEventArgs<T>>> call)
        {
            AsyncResponceEventArgs<T> answer = null;
            var answered = new ManualResetEvent(false);
            WithoutRunnerContext(() => call(e =>
            {
                answer = e;
                answered.Set();
            }));
            Assert.True(answered.WaitOne(Wait), "answered within " + Wait + " ms");
            return answer;
        }

        /// <summary>
        /// A call into the layers without the test runner's synchronization context (the program's is WPF's dispatcher):
        /// the layers' AsyncOperations would post their periodic callbacks to the runner's few worker threads and starve
        /// it, and as they end with Post (not PostOperationCompleted), xUnit would wait after the test until they are
        /// finalized (minutes).
        /// </summary>
        internal static void WithoutRunnerContext(Action call)
        {
            SynchronizationContext runner = SynchronizationContext.Current;
            SynchronizationContext.SetSynchronizationContext(null);
            try
            {
                call();
            }
            finally
            {
                SynchronizationContext.SetSynchronizationContext(runner);
            }
        }

        internal static bool Eventually(Func<bool> condition)
        {
            DateTime end = DateTime.UtcNow.AddMilliseconds(Wait);
            while (DateTime.UtcNow < end)
            {
                try
                {
                    if (condition()) return true;
                }
                catch (NullReferenceException)
                {
                }
                Thread.Sleep(100);
            }
            return false;
        }
    }
}
