/*
 * Runs the HSU-direct, point-to-point HSU and sync unit layers end to end against an in-process
 * SNMP unit agent. Each test first calls LogIn, which seeds the agent's values, fills the fake
 * runtime settings, points Caliburn's IoC at a local service map, then runs InitApplication and
 * Login on the controller. The tests then poll with LoginFlowTests.Eventually until the background
 * monitor has filled the device, and issue dialog reads and writes through Request and Set, which
 * block on the callback. ReadsAndSets holds the checks shared by both HSU tests. Dispose logs out,
 * stops the agent and restores IoC.GetInstance.
 */
using System;
using System.Collections.Generic;
using System.IO;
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
    /// The HSU-direct, point-to-point HSU and sync unit layers read their stages from the query
    /// catalogue (008) under the names that 009's device classes ask for, after 019's login
    /// (CBLController, as LoginFlowTests runs it) against stubs/SnmpUnit.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class HsuSyncDataTests : IDisposable
    {
        /// <summary>
        /// The map the replaced IoC.GetInstance reads once LogIn has filled it; any type not in it
        /// resolves to null.
        /// </summary>
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        /// <summary>
        /// Captured when the test instance is built so Dispose can restore the static resolver; the
        /// shared collection keeps the other tests that replace it from running in parallel.
        /// </summary>
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        /// <summary>
        /// A single fake serves the test and the controller: LogIn fills its backing Values and
        /// registers it as both IRuntimeSettings and ISwuSettings.
        /// </summary>
        internal readonly IRuntimeSettings _settings = BusinessLogicTests.Fake.Of<IRuntimeSettings>();
        internal readonly CBLController _controller = new CBLController();
        /// <summary>
        /// Null until LogIn runs, which is why Dispose uses the null-conditional call.
        /// </summary>
        internal UnitAgent _unit;

        public void Dispose()
        {
            // Logout runs while the agent and the local service map are still in place; the
            // resolver is restored last.
            _controller.Logout();
            _unit?.Dispose();
            IoC.GetInstance = _previousGetInstance;
        }

        [Fact]
        public void HsuDirectLayerFillsItsCountersSiteAndMonitorAndADialogsSetReachesTheUnit()
        {
            LogIn("oduHSUIntegratedAntenna");
            // Login answers before the device object exists, so this polls for up to
            // LoginFlowTests' 30-second wait.
            Assert.True(LoginFlowTests.Eventually(() => _controller.CpeDataLayer.CpeDirect != null), "HSU-direct device");
            // The HSU-direct device loads its coordinates dialog with
            // GeographicalCoordinatesMessage; the point-to-point test passes
            // LOCATION_CHANGE_REQUEST instead.
            ReadsAndSets(_controller.CpeDataLayer.CpeDirect, BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage);
        }

        [Fact]
        public void PointToPointHsuLayerFillsItsCountersSiteAndMonitorAndADialogsSetReachesTheUnit()
        {
            // The detector reads the sub-project (point-to-point) on a linked unit of agent 33.15.
            LogIn("oduHSUIntegratedAntenna", "ActualConnectMode=2");
            // With ActualConnectMode=2 seeded, login records the point-to-point sub-project in the
            // settings, which selects PtpDataLayer rather than CpeDataLayer.
            Assert.Equal(GlobalConsts.SubProjectTypes.PTP_CpeProjectType, _settings.SubProjectType);
            Assert.True(LoginFlowTests.Eventually(() => _controller.PtpDataLayer.LocalDevice != null), "point-to-point HSU");
            ReadsAndSets(_controller.PtpDataLayer.LocalDevice, BLConsts.eMPBLInterrupts.LOCATION_CHANGE_REQUEST);
        }

        [Fact]
        public void SyncUnitLayerFillsItsCountersSiteInterfacesAndHssTablesAndADialogsSetReachesTheUnit()
        {
            // An ISU with two associated HSCs and two discovered units.
            LogIn("hssISU", "SubnetMask=255.255.0.0", "HssNumOfAssociatedCU=2",
                "HssAssosiatedCUDescription.1=10.0.0.1,None,1,33.333 Mbps,0%,HSC_A,Synched,220,1,60",
                "HssAssosiatedCUDescription.2=10.0.0.2,None,1,33.333 Mbps,0%,HSC_B,Synched,220,1,60", "HssNumOfDiscoveredOdus=2", "InterfaceDescription.2=LAN2", "RecentEventsCounter=2",
                "RecentEventsText.1=Link up", "RecentEventsTime.1=100", "RecentEventsSeverity.1=1", "RecentEventsIfIndex.1=2",
                "HssDiscoverOduDescription.1=7,10.0.1.1,1,1,1,1,Roof,1,0,0,ODU_A", "HssDiscoverOduDescription.2=7,10.0.1.2,1,1,1,1,Roof,1,0,0,ODU_B");
            Assert.True(LoginFlowTests.Eventually(() => _controller.SyncDataLayer.SyncDevice != null), "sync device");
            ISyncDevice isu = _controller.SyncDataLayer.SyncDevice;

            // Counters (MonitorCountersQuery) and the monitor's associated HSCs (HssAssociatedHscQuery), as the main screen shows them.
            Assert.True(LoginFlowTests.Eventually(() => isu.IpParams.SubnetMask == "255.255.0.0"), "counters read");
            // The agent's rows .1 and .2 land at list positions 0 and 1, so HSC_B, the sixth field
            // of row .2, is at index 1.
            Assert.True(LoginFlowTests.Eventually(() => isu.HssData.EthernetHSCes.Count == 2 && isu.HssData.EthernetHSCes[1].Name == "HSC_B"), "associated HSCs");

            // The configuration dialog's load (pre-site, then site configuration) and the interfaces table.
            var pages = (Dictionary<BLConsts.eConfigPages, IModel>)Request(isu, BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR).Responce.DataObject;
            // The sync unit keys its system page as SystemConfig, where the HSU pages use SYSTEM;
            // "Ops" is the SysContact that LogIn seeds.
            Assert.Equal("Ops", ((ISystem)pages[BLConsts.eConfigPages.SystemConfig]).SysContact);
            Assert.Null(Request(isu, BLConsts.eMPBLInterrupts.InterfaceTable).Error);
            // The table request returns nothing checked here, so its effect is read from the
            // private m_interfaces map of interface index to description;
            // InterfaceDescription.2=LAN2 gives key 2.
            var interfaces = (Dictionary<int, string>)isu.GetType().GetField("m_interfaces", System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.Instance).GetValue(isu);
            Assert.Equal("LAN2", interfaces[2]);

            // The recent events dialog: the count, then the events with their interfaces' names.
            Assert.Equal(2, (int)Request(isu, BLConsts.eMPBLInterrupts.RECENT_EVENTS_COUNTER).Responce.DataObject);
            // Each event's interface name comes from m_interfaces, filled by the InterfaceTable
            // request above; event 1 has RecentEventsIfIndex 2, so it must show LAN2.
            var events = (ITableDataList<IRecentEventItem>)Request(isu, BLConsts.eMPBLInterrupts.RECENT_EVENTS_TABLE).Responce.DataObject;
            Assert.Contains(events, e => e.Interface == "LAN2");

            // The HSS discovery dialog: it starts the unit's discovery, then reads the count and the table.
            isu.SetAttributeData(MibAttributes.HssDiscover, 1);
            // The set request sends the value staged by SetAttributeData just before it; the agent
            // then reports it back as the string "1".
            Assert.Null(Set(isu, BLConsts.eMPBLInterrupts.emmReSyncHssDiscover).Error);
            Assert.Equal("1", _unit.Get("HssDiscover"));
            // The count comes from the seeded HssNumOfDiscoveredOdus=2.
            Assert.Equal(2, (int)Request(isu, BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTableCounter).Responce.DataObject);
            // Index 1 is the second discovery row, whose last comma-separated field is ODU_B.
            Assert.Equal("ODU_B", ((ITableDataList<IHssDiscoveryItem>)Request(isu, BLConsts.eMPBLInterrupts.emmGetHssDiscoveryTable).Responce.DataObject)[1].DeviceName);
        }

        /// <summary>
        /// The HSU's counters (COUNTERS_UPDATE) and monitor, the configuration dialog's load (the pre-site
        /// and site stages), the coordinates dialog's load, and the system page's Apply (016 SystemViewModel: the value, then the set).
        /// </summary>
        private void ReadsAndSets(ILocalDevice hsu, BLConsts.eMPBLInterrupts coordinates)
        {
            // "Roof" is the SysLocation seeded in LogIn, so a match shows the counters poll has
            // run at least once.
            Assert.True(LoginFlowTests.Eventually(() => hsu.Location == "Roof"), "counters read");
            // Status changes only after the monitor has read the unit state that LogIn seeds.
            Assert.True(LoginFlowTests.Eventually(() => hsu.Status == BLConsts.eBtsStates.transceiving), "monitor read");
            var pages = (Dictionary<BLConsts.eConfigPages, IModel>)Request(hsu, BLConsts.eMPBLInterrupts.START_CONFIGURATION_MONITOR).Responce.DataObject;
            Assert.Equal("Ops", ((ISystem)pages[BLConsts.eConfigPages.SYSTEM]).SysContact);
            // GeoLocation is seeded as "32.5,34.8"; the first value becomes the latitude.
            Assert.Equal(32.5, ((IGeoInformation)Request(hsu, coordinates).Responce.DataObject).DeviceLatitude);

            // Applying a page stages the new value first, and the eConfigChanged set then sends
            // it; the agent then holds "Mast" instead of "Roof".
            hsu.SetAttributeData(MibAttributes.SysLocation, "Mast");
            Assert.Null(Set(hsu, BLConsts.eMPBLInterrupts.eConfigChanged).Error);
            Assert.Equal("Mast", _unit.Get("SysLocation"));
        }

        internal void LogIn(string product, params string[] values)
        {
            // Port 0 lets the agent pick a free UDP port, which the login reads back from
            // _unit.Port.
            _unit = new UnitAgent(new UnitOptions
            {
                Port = 0,
                MibFile = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "Mib.txt"),
                Product = product,
                Verbose = Environment.GetEnvironmentVariable("UNIT_VERBOSE") != null
            });
            // Each entry is split at its first '=', so values may contain commas; for example
            // "GeoLocation=32.5,34.8" becomes name GeoLocation and value "32.5,34.8". An entry
            // without '=' makes Substring throw.
            foreach (string value in new[] { "MajorAgentVersion=33", "MinorAgentversion=15", "SysLocation=Roof", "SysContact=Ops", "CpeStateDirect=7", "GeoLocation=32.5,34.8" })
                _unit.Set(value.Substring(0, value.IndexOf('=')), value.Substring(value.IndexOf('=') + 1));
            foreach (string value in values)
                _unit.Set(value.Substring(0, value.IndexOf('=')), value.Substring(value.IndexOf('=') + 1));
            // The agent starts only after every value has been seeded.
            _unit.Start();

            // Values is the dictionary the fake settings read from; these keys are set before
            // InitApplication reads them.
            var settings = BusinessLogicTests.Fake.Get(_settings).Values;
            settings["RecentIpAddresses"] = new List<string> { "127.0.0.1" };
            settings["MonitorInterval"] = 1000;
            settings["Timeout"] = 2000;
            settings["SectorMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            settings["LinkMonitorHeaders"] = new Dictionary<GlobalConsts.ColumnNames, IGridColumn>();
            // InitApplication looks for info.dat under Application.StartupPath\Files, which under
            // a test host is the host's folder; the file is copied there only if it is absent.
            string files = Path.Combine(System.Windows.Forms.Application.StartupPath, "Files");
            Directory.CreateDirectory(files);
            if (!File.Exists(Path.Combine(files, "info.dat")))
                File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Files", "info.dat"), Path.Combine(files, "info.dat"));
            _services[typeof(IRuntimeSettings)] = _settings;
            _services[typeof(ISwuSettings)] = _settings;
            _services[typeof(IDataAccess)] = _controller;
            _services[typeof(IServiceLocator)] = new WmuxLogin.ServiceLocator();
            _services[typeof(IDebugHsuMultiplier)] = new DebugHsuMultiplier();
            // The key argument is ignored; lookups go by type alone.
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;

            // InitApplication has to succeed before Login can run; both block on their callbacks.
            Assert.Null(LoginFlowTests.Answer<IPreLoginResult>(done => _controller.InitApplication(new[] { "RENRELORManager.exe" }, new ResultCallback<IPreLoginResult>(done))).Error);
            // The settings hold the same user type and SNMP version as the login parameters, just
            // as the login form stores them.
            _settings.UserType = GlobalConsts.eUserType.OPERATOR;
            _settings.LoginSnmpVersion = GlobalConsts.SnmpMode.V2;
            var login = new LoginParams
            {
                IpAddress = "127.0.0.1", OduEndPointPort = _unit.Port, ReadOnlyCommunity = "public", ReadWriteCommunity = "private",
                UserType = GlobalConsts.eUserType.OPERATOR, LoginSnmpVersion = GlobalConsts.SnmpMode.V2
            };
            Assert.Null(LoginFlowTests.Answer<ILoginResult>(done => _controller.Login(login, true, done)).Error);
        }

        /// <summary>
        /// Answer clears the synchronization context for the call and waits up to 30 seconds for
        /// the callback; Set below does the same for SetDataRequest.
        /// </summary>
        internal static AsyncResponceEventArgs<IUIResponse> Request(IDeviceBase device, BLConsts.eMPBLInterrupts request)
        {
            return LoginFlowTests.Answer<IUIResponse>(done => device.GetDataRequest(request, new ResultCallback<IUIResponse>(done)));
        }

        private static AsyncResponceEventArgs<IUIResponse> Set(IDeviceBase device, BLConsts.eMPBLInterrupts request)
        {
            return LoginFlowTests.Answer<IUIResponse>(done => device.SetDataRequest(request, new ResultCallback<IUIResponse>(done)));
        }
    }
}
