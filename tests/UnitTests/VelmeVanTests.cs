/*
 * Tests the field tool's view models without WPF, by resolving their services through a replaced
 * IoC.GetInstance. The shared data, data access and window manager come from a dictionary. The
 * first two and most other dependencies are remoting proxies from Fake.Of: a test primes each one
 * through Fake.Get(x).Values with property values and method answers, then asserts on
 * Fake.Get(x).Calls. The shared data holds a real FtaScreenManager whose notifications reach a
 * proxied owner, so navigation shows up as recorded owner calls. Dispose restores the previous
 * resolver.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using Caliburn.Micro;
using LogoFX.Async;
using VelmeVan;
using VelmeVan.AntAlignment.ViewModels;
using VelmeVan.Commission.ViewModels;
using VelmeVan.Map.Provider;
using VelmeVan.Pages.ViewModels;
using VelmeVan.Surveyor.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.AntennaAlignment;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.SiteSurveyor;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 022 VelmeVan (the field tool's view models): the jobs of shared/parts/022.md §2 whose logic
    /// runs below WPF. The controller, the shared data and the data layer are stand-ins built from
    /// their 005 interfaces (Fake below); the map search and the converters need System.Device and
    /// WPF, which Mono lacks.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class VelmeVanTests : IDisposable
    {
        /// <summary>
        /// Restored in Dispose, since the "Caliburn IoC" collection shares this global with other
        /// test classes.
        /// </summary>
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        /// <summary>
        /// Each is a transparent proxy. Unset properties read as null, or as the default of a value
        /// type.
        /// </summary>
        private readonly IFtaProcessController _controller = Fake.Of<IFtaProcessController>();
        private readonly IFtaSharedDataService _sharedData = Fake.Of<IFtaSharedDataService>();
        private readonly IDataAccess _dataAccess = Fake.Of<IDataAccess>();
        private readonly IFtaScreenManagerOwner _owner = Fake.Of<IFtaScreenManagerOwner>();
        /// <summary>
        /// DialogRecorder adds every model passed to ShowDialog or ShowWindow to this list.
        /// </summary>
        private readonly List<object> _dialogs = new List<object>();

        public VelmeVanTests()
        {
            _services[typeof(IFtaSharedDataService)] = _sharedData;
            _services[typeof(IDataAccess)] = _dataAccess;
            _services[typeof(IWindowManager)] = new DialogRecorder(_dialogs);
            // The proxy's getter returns Values["FtaController"], so _dataAccess.FtaController is
            // _controller.
            Fake.Get(_dataAccess).Values["FtaController"] = _controller;
            // A real FtaScreenManager. Its notifications call methods on _owner, which the owner
            // proxy records in Calls.
            Fake.Get(_sharedData).Values["ScreenManager"] = new FtaScreenManager(_owner);
            Fake.Get(_sharedData).Values["ApplicationName"] = "WinTouch";
            // The key argument is ignored, and unknown types resolve to null.
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;
        }

        public void Dispose()
        {
            IoC.GetInstance = _previousGetInstance;
        }

        // ---- main window (its PIN and mode pages, the link check, the screen manager) ----
        // HostingWindowViewModel itself, the preferences and the device address read
        // IRuntimeSettings, which names WPF colours: Mono cannot load any object of it.

        [Fact]
        public void PinModeAndLinkChecksLeadTheScreenManagerToTheWindow()
        {
            var login = new FtaLoginScreenViewModel { PinCode = "111111" };
            login.LoginCommand.Execute(null);
            Assert.Equal("Incorrect PIN code", login.ErrorMessage);
            // The PIN reaches the controller as the first argument of the single
            // PasswordValidation call. No answer is registered for that call, so the proxy returns
            // null or a value type's default.
            Assert.Equal("111111", Fake.Get(_controller).Calls.Single(c => c.Item1 == "PasswordValidation").Item2[0]);

            new FtaModeSelectionScreenViewModel().ManualModeCommand.Execute(null);
            Assert.Contains(Fake.Get(_controller).Calls, c => c.Item1 == "ManualModeSelected");

            var results = new List<string>();
            // Nothing is stored under "DataLayer" yet, so this first check is expected to give
            // ERROR_NO_CONNECTION.
            FtaLinkStateResolver.Resolve(BLConsts.eCpeStates.LinkDown, true, (ok, error) => results.Add(ok ? "ok" : error));
            var cpe = Fake.Of<ICpeDirectSector>();
            Fake.Get(cpe).Values["LinkState"] = BLConsts.eCpeStates.Idle;
            // The extra type makes CanCastTo accept a cast to ICpeDataLayer as well as
            // IUserDataLayer.
            var dataLayer = Fake.Of<IUserDataLayer>(typeof(ICpeDataLayer));
            Fake.Get(dataLayer).Values["IsConnected"] = true;
            Fake.Get(dataLayer).Values["CpeDirect"] = cpe;
            Fake.Get(_dataAccess).Values["DataLayer"] = dataLayer;
            FtaLinkStateResolver.Resolve(BLConsts.eCpeStates.ScanOrLinkUp, false, (ok, error) => results.Add(ok ? "ok" : error));
            FtaLinkStateResolver.Resolve(BLConsts.eCpeStates.LinkDown, true, (ok, error) => results.Add(ok ? "ok" : error));
            // In call order: no data layer gives no connection, a connected unit whose CPE is Idle
            // gives no link, and the third call succeeds.
            Assert.Equal(new[] { FtaLinkStateResolver.ERROR_NO_CONNECTION, FtaLinkStateResolver.ERROR_NO_LINK, "ok" }, results);

            _sharedData.ScreenManager.ActivateAntennaAlignmentView();
            _sharedData.ScreenManager.CloseConnectionToDeviceWindow();
            // Only the owner calls are compared, in order, which shows that the screen manager
            // forwards each request.
            Assert.Equal(new[] { "OnActivateAntennaAlignmentView", "OnCloseConnectionToDeviceWindow" }, Fake.Get(_owner).Calls.Select(c => c.Item1));
        }

        // ---- navigation bar ----

        [Fact]
        public void NavigationRefusesASectorAndARegisteredUnitWithANoticeOnTheMap()
        {
            var notices = new List<string>();
            // Subscribes on the real screen manager, so every notice the page sends is collected.
            _sharedData.ScreenManager.OnShowNotificationOnMap += notices.Add;
            var navigation = new NavigationPageViewModel { NotifyOnMap = true };
            // A data layer castable to ISector, so the first Commission is refused with "Point to
            // Point link is required".
            Fake.Get(_dataAccess).Values["DataLayer"] = Fake.Of<IUserDataLayer>(typeof(ISector));
            navigation.CommissionCommand.Execute(null);

            var cpe = Fake.Of<ILocalDevice>(typeof(ICpe));
            var antenna = Fake.Of<IAntenna>();
            Fake.Get(antenna).Values["AntennaAlignmentState"] = DeviceAlignmentStatuses.Aligned;
            Fake.Get(cpe).Values["Antenna"] = antenna;
            Fake.Get(cpe).Values["LinkState"] = BLConsts.eCpeStates.Registered;
            var dataLayer = Fake.Of<IUserDataLayer>();
            Fake.Get(dataLayer).Values["LocalDevice"] = cpe;
            Fake.Get(_dataAccess).Values["DataLayer"] = dataLayer;
            Fake.Get(_sharedData).Values["CurrentOrder"] = Fake.Of<IWorkingOrder>();
            // The second refusal comes from a CPE whose link state is Registered.
            navigation.CommissionCommand.Execute(null);

            Assert.Equal(new[] { "Point to Point link is required", "Test must be performed on unregistered HSU only" }, notices);
            // No owner call means neither attempt navigated away.
            Assert.Empty(Fake.Get(_owner).Calls);
        }

        // ---- server project ----

        [Fact]
        public void ProjectCodeOfFiveDigitsOpensTheProject()
        {
            var server = new ConfigureConnectionToServerViewModel { ProjectCode = "12a45" };
            server.OkCommand.Execute(null);
            // "12a45" is rejected before any controller call.
            Assert.Equal("Code should be numeric", server.ErrorMessage);
            Assert.DoesNotContain(Fake.Get(_controller).Calls, c => c.Item1 == "OpenProject");

            server.ProjectCode = "12345";
            server.OkCommand.Execute(null);
            // The page sets ProjectId through the proxy's setter, and the getter reads the stored
            // value back.
            Assert.Equal(12345, _sharedData.ProjectId);
            Assert.Contains(Fake.Get(_controller).Calls, c => c.Item1 == "OpenProject");
            Assert.Contains(Fake.Get(_owner).Calls, c => c.Item1 == "OnCloseConnectionToServerWindow");
        }

        // ---- working orders ----

        [Fact]
        public void OrderTableGroupsOnePlaceAndContinueStartsTheTest()
        {
            // SiteWalk mode selects the SiteWalkWorkingOrders list, so order 4 from the
            // commissioning list should not appear.
            Fake.Get(_sharedData).Values["FtaWorkingMode"] = FtaModes.SiteWalk;
            var orders = Fake.Of<IWorkingOrdersCollection>();
            Fake.Get(orders).Values["SiteWalkWorkingOrders"] = new List<IWorkingOrder>
            {
                Order(1, "CELL-A", 32.1, 34.8), Order(2, "CELL-A", 32.1, 34.8), Order(3, "CELL-B", 32.2, 34.9)
            };
            Fake.Get(orders).Values["CommissioningWorkingOrders"] = new List<IWorkingOrder> { Order(4, "CELL-C", 32.3, 35.0) };
            Fake.Get(_controller).Values["WorkingOrders"] = orders;
            var table = new WorkingOrderListViewModel();

            // ReadOrder is non-public, so it is invoked by reflection before sorting.
            typeof(WorkingOrderListViewModel).GetMethod("ReadOrder", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(table, null);
            table.SortType = OrdersSortTypes.SmallCellName;

            // Orders 1 and 2 share CELL-A and the same place, so three orders give two rows, and
            // the first row holds several orders.
            Assert.Equal(new[] { "CELL-A", "CELL-B" }, table.Orders.Select(o => o.SmallCellName));
            Assert.True(table.Orders[0].IsMultipleView);
            var single = table.Orders[1];
            single.ContinueToWorkCommand.Execute(null);
            // ContinueToWork on the single CELL-B row sets CurrentOrder through the proxy's
            // setter. Its ID, 3, is read back.
            Assert.Equal(3, _sharedData.CurrentOrder.ID);
            Assert.Contains(Fake.Get(_controller).Calls, c => c.Item1 == "StartTest");
        }

        [Fact]
        public void ContinueOnAGroupStartsTheSelectedMembersOrder()
        {
            Fake.Get(_sharedData).Values["FtaWorkingMode"] = FtaModes.SiteSurvey;
            var group = new WorkingOrderElementViewModel(new List<IWorkingOrder> { Order(1, "CELL-A", 32.1, 34.8), Order(2, "CELL-A", 32.1, 34.8) });
            // The second member, order 2, is selected, so continuing on the group should start
            // order 2.
            group.SelectedOrder = group.ListOfOrders[1];
            group.ContinueToWorkCommand.Execute(null);
            Assert.Equal(2, _sharedData.CurrentOrder.ID);
        }

        [Fact]
        public void DistanceFromTheOrdersOwnPlaceIsZero()
        {
            var order = new WorkingOrderElementViewModel(Order(1, "CELL-A", 32.1, 34.8));
            // Longitude 34.8 and latitude 32.1 are the order's own coordinates, given in that
            // order, so the distance is 0.
            order.CalculateDistance(34.8, 32.1, 0);   // the user's longitude, latitude and altitude
            Assert.Equal(0, order.Distance);
        }

        // ---- map tiles ----

        [Fact]
        public void MapTilesComeFromTheOfflineFolderElseFromTheConfiguredServer()
        {
            var folder = Path.Combine(Path.GetTempPath(), "vv-tiles-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(Path.Combine(folder, "15"));
            // Stored tile for zoom 15, x 100, y 200, named x_y.png inside a folder named after the
            // zoom.
            File.WriteAllBytes(Path.Combine(folder, "15", "100_200.png"), new byte[] { 1 });
            try
            {
                var provider = new FileSystemProvider(folder);
                Assert.True(provider.TileSource.IsInitialized);

                var stored = provider.TileSource.GetTileUri(15, 100, 200);
                Assert.True(stored.IsFile);
                // Tile x 101 has no file, so its URI is built from the configured server with the
                // same zoom/x/y.
                var online = provider.TileSource.GetTileUri(15, 101, 200);
                Assert.Equal("http://127.0.0.1:8080/tiles/15/101/200.png", online.AbsoluteUri);
            }
            finally
            {
                Directory.Delete(folder, true);
            }
        }

        // ---- antenna alignment ----

        [Fact]
        public void AlignmentSetupWritesChangedAirValuesInOneRequestThenResyncs()
        {
            var channels = Fake.Of<IChannelManager>();
            // The CPE's current channel and bandwidth. Bandwidth "20" equals the page's value, so
            // only the frequency and the sector are changed.
            Fake.Get(channels).Values["Frequency"] = 5745000.0;
            Fake.Get(channels).Values["ChannelBW"] = 20;
            Fake.Get(channels).Values["CbwList"] = new List<IChannelBandwith>();
            var cpe = Fake.Of<ICpeDirect>();
            Fake.Get(cpe).Values["ChannelManager"] = channels;
            Fake.Get(cpe).Values["SectorId"] = "OLDSECTOR";
            Fake.Get(cpe).Values["LinkState"] = BLConsts.eCpeStates.Registered;
            // Answers each SetDataRequest by calling the callback in args[1] at once with a
            // response, so both requests complete inside PerformSetData.
            Fake.Get(cpe).Values["SetDataRequest"] = (Func<object[], object>)(args =>
            {
                ((Delegate)args[1]).DynamicInvoke(new AsyncResponceEventArgs<IUIResponse>(Fake.Of<IUIResponse>()));
                return null;
            });
            var element = Fake.Of<IAntennaAlignmentElement>();
            Fake.Get(element).Values["CpeDevice"] = cpe;
            var dataLayer = Fake.Of<IUserDataLayer>();
            Fake.Get(dataLayer).Values["AntAlignmnetElement"] = element;
            Fake.Get(_dataAccess).Values["DataLayer"] = dataLayer;
            // CurrentFrequency "5765.000" is written as 5765000, i.e. the page value times 1000,
            // as the next assert expects.
            var page = new InitialPageViewModel { CurrentCbw = "20", CurrentFrequency = "5765.000", SectorId = "NEWSECTOR1" };
            var done = false;

            page.PerformSetData(() => done = true);

            var calls = Fake.Get(cpe).Calls;
            var sets = calls.Where(c => c.Item1 == "SetAttributeData").Select(c => c.Item2[0] + "=" + c.Item2[1]).ToList();
            // Both changed values and the resync go out as attribute sets, in this order, ahead of
            // the air-interface request.
            Assert.Equal(new[] { MibAttributes.OperationChannel + "=5765000", MibAttributes.SectorId + "=NEWSECTOR1", MibAttributes.AirResync + "=1" }, sets);
            Assert.Equal(new object[] { BLConsts.eMPBLInterrupts.InTouchRequestPutAirInterfaceData, BLConsts.eMPBLInterrupts.InTouchRequestAlignmentDataForLink },
                calls.Where(c => c.Item1 == "SetDataRequest").Select(c => c.Item2[0]).ToArray());
            Assert.True(done);
        }

        // ---- site-survey settings and the throughput test on the best channels ----

        [Fact]
        public void SurveyScansKeepsTheBestSyncedChannelAndStoresTheScan()
        {
            var config = Fake.Of<IFtaConfigHelper>();
            Fake.Get(config).Values["IsTputTestEnabled"] = true;
            Fake.Get(config).Values["BestChannelsSamplesCount"] = 10;
            Fake.Get(_controller).Values["ConfigHelper"] = config;
            Fake.Get(_sharedData).Values["CurrentOrder"] = Fake.Of<IWorkingOrder>();
            // 5785 has the highest throughput (90) but is not synced, so the best synced channel
            // is 5765 (80 against 5745's 50).
            var scan = new List<ITputChannelData> { Channel(5745, 50, true), Channel(5765, 80, true), Channel(5785, 90, false) };
            // The unit's test ends later: each finish callback runs after the call that started it.
            var pending = new Queue<Action>();
            var surveyor = Fake.Of<ISiteSurveyor>();
            var surveyorFake = Fake.Get(surveyor);
            surveyorFake.Values["PerformTputTest"] = (Func<object[], object>)(args =>
            {
                // A single-argument call is the full scan. It queues filling TputTestData with the
                // whole scan, then the finish callback.
                if (args.Length == 1)
                {
                    pending.Enqueue(() => surveyorFake.Values["TputTestData"] = scan);
                    pending.Enqueue((Action)args[0]);
                    return null;
                }
                // A per-channel test: its first argument holds the frequency list and its callback
                // is args[2]. Only that channel's data is reported.
                var frequency = (int)((List<double>)args[0])[0];
                pending.Enqueue(() => surveyorFake.Values["TputTestData"] = scan.Where(c => c.Frequency == frequency).ToList());
                pending.Enqueue((Action)args[2]);
                return null;
            });
            // Returns a copy of the scan as the best channels, leaving the order to the page.
            surveyorFake.Values["CalculateBestChannels"] = (Func<object[], object>)(args => scan.ToList());
            var dataLayer = Fake.Of<IUserDataLayer>();
            Fake.Get(dataLayer).Values["SiteSurveyor"] = surveyor;
            Fake.Get(_dataAccess).Values["DataLayer"] = dataLayer;
            var page = new SiteSurveyPageViewModel();

            page.OpenConfigurationCommand.Execute(null);
            page.ConfigPage.CloseCommand.Execute(null);
            Assert.False(page.IsConfigurationOpen);
            // Closing the configuration page without saving must revert the config helper's
            // pending changes.
            Assert.Contains(Fake.Get(config).Calls, c => c.Item1 == "RevertLastChanges");

            page.StartTestCommand.Execute(null);
            // Runs the queued steps in order. A finish callback may queue further tests, and the
            // loop keeps going until nothing is left.
            while (pending.Count > 0)
            {
                pending.Dequeue()();
            }

            Assert.True(page.IsTestFinished);
            Assert.Equal(5765, page.BestChannel.Frequency);
            var stored = Fake.Get(_controller).Calls.Single(c => c.Item1 == "StoreSiteWalkOutputData");
            // Assert.Equal compares the lists element by element, so the stored data must be the
            // full scan in order.
            Assert.Equal(scan, (List<ITputChannelData>)stored.Item2[0]);
            Assert.Contains(Fake.Get(_controller).Calls, c => c.Item1 == "FinishTest");
        }

        // ---- commissioning ----

        [Fact]
        public void CommissioningMeasuresTheChannelAndStoresTheResult()
        {
            var config = Fake.Of<IFtaConfigHelper>();
            Fake.Get(config).Values["CurrentFreq"] = 5745.0;
            Fake.Get(config).Values["CommissionTestDuration"] = 2;
            Fake.Get(config).Values["DownlinkTarget"] = 100.0;
            Fake.Get(config).Values["UpLinkTarget"] = 50.0;
            Fake.Get(_controller).Values["ConfigHelper"] = config;
            Fake.Get(_sharedData).Values["MaximalAggTput"] = 1000;
            var surveyor = Fake.Of<ISiteSurveyor>();
            Fake.Get(surveyor).Values["PerformTputTest"] = (Func<object[], object>)(args =>
            {
                Assert.Equal(new List<double> { 5745.0 }, (List<double>)args[0]);
                // A duration of 2 reaches the surveyor as 120 in the fourth argument.
                Assert.Equal(120, args[3]);
                var channel = Channel(5745, 40, true);
                Fake.Get(channel).Values["AverageTputRemote"] = 90.0;
                Fake.Get(channel).Values["AverageRss"] = -50.0;
                Fake.Get(channel).Values["AverageRssRemote"] = -55.0;
                Fake.Get(surveyor).Values["TputTestData"] = new List<ITputChannelData> { channel };
                ((Action)args[2])();
                return null;
            });
            var dataLayer = Fake.Of<IUserDataLayer>();
            Fake.Get(dataLayer).Values["SiteSurveyor"] = surveyor;
            Fake.Get(_dataAccess).Values["DataLayer"] = dataLayer;
            var page = new CommissionPageViewModel();

            page.StartTestCommand.Execute(null);

            var output = (ICommissionOutputData)Fake.Get(_controller).Calls.Single(c => c.Item1 == "StoreInstallationOutputData").Item2[0];
            Assert.Equal(90.0, output.TputDown);
            // Down is the remote average (90) and up is the local average (40).
            Assert.Equal(40.0, output.TputUp);
            Assert.Equal(-55, output.RssRemote);
            // 130 equals 90 + 40. The optimal 150 equals the targets 100 + 50.
            Assert.Equal(130.0, page.TestFinished.AggregatedCapacity);
            Assert.Equal(150, page.TestFinished.OptimalAggValue);
            Assert.False(page.IsTestRunning);
        }

        // ---- helpers ----

        private static IWorkingOrder Order(int id, string smallCell, double latitude, double longitude)
        {
            var order = Fake.Of<IWorkingOrder>();
            var values = Fake.Get(order).Values;
            // Keys are the IWorkingOrder property names, which the proxy's getters read back.
            values["ID"] = id;
            values["SmallCellName"] = smallCell;
            values["SmallCellLatitude"] = latitude;
            values["SmallCellLongitude"] = longitude;
            values["DonorName"] = "DONOR-" + id;
            return order;
        }

        private static ITputChannelData Channel(int frequency, double tput, bool isSync)
        {
            var channel = Fake.Of<ITputChannelData>();
            var values = Fake.Get(channel).Values;
            values["Frequency"] = frequency;
            values["AverageTput"] = tput;
            values["IsSync"] = isSync;
            // Compares this channel's throughput with the other's, e.g. 80 against 50 gives 1.
            // Sorting by it ranks channels by AverageTput.
            values["CompareTo"] = (Func<object[], object>)(args => tput.CompareTo(((ITputChannelData)args[0]).AverageTput));
            return channel;
        }

        /// <summary>The window manager: records each dialog; a question before closing is answered Yes.</summary>
        internal sealed class DialogRecorder : IWindowManager
        {
            private readonly List<object> _dialogs;

            public DialogRecorder(List<object> dialogs)
            {
                _dialogs = dialogs;
            }

            /// <summary>
            /// Always returns true. A message box marked as a close notification is approved first,
            /// which answers Yes.
            /// </summary>
            public bool? ShowDialog(object rootModel, object context = null, IDictionary<string, object> settings = null)
            {
                _dialogs.Add(rootModel);
                var box = rootModel as FtaMessageBoxViewModel;
                if (box != null && box.IsCloseNotification)
                {
                    box.ApproveCommand.Execute(null);
                }
                return true;
            }

            public void ShowWindow(object rootModel, object context = null, IDictionary<string, object> settings = null)
            {
                _dialogs.Add(rootModel);
            }
        }

        /// <summary>
        /// An interface stand-in: properties keep what is set (or what Values holds), events keep
        /// their handlers (Raise calls them), other calls are recorded and answered by a
        /// Func&lt;object[], object&gt; in Values under the method's name.
        /// </summary>
        private sealed class Fake : RealProxy, IRemotingTypeInfo
        {
            /// <summary>
            /// The proxied interface comes first, followed by any extra types passed to Of.
            /// </summary>
            private readonly Type[] _types;
            /// <summary>
            /// Property values and method answers share this one map, keyed by property or method
            /// name.
            /// </summary>
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            /// <summary>
            /// Only ordinary method calls are recorded. Property and event accessors, Equals,
            /// GetHashCode and ToString are not.
            /// </summary>
            public readonly List<Tuple<string, object[]>> Calls = new List<Tuple<string, object[]>>();
            private readonly Dictionary<string, Delegate> _events = new Dictionary<string, Delegate>();

            private Fake(Type type, Type[] others) : base(type)
            {
                _types = new[] { type }.Concat(others).ToArray();
            }

            public static T Of<T>(params Type[] others) where T : class
            {
                // The transparent proxy is cast to T. Every call on it reaches Invoke below.
                return (T)new Fake(typeof(T), others).GetTransparentProxy();
            }

            public static Fake Get(object proxy)
            {
                // Recovers the Fake behind a proxy from Of, so a test can reach its Values and
                // Calls.
                return (Fake)RemotingServices.GetRealProxy(proxy);
            }

            public void Raise(string eventName, params object[] args)
            {
                Delegate handler;
                // Does nothing when no handler was ever added, or when all handlers were removed.
                if (_events.TryGetValue(eventName, out handler) && handler != null)
                {
                    handler.DynamicInvoke(args);
                }
            }

            public string TypeName { get; set; }

            public bool CanCastTo(Type fromType, object o)
            {
                // A cast succeeds if any listed type is the requested type or implements it. For
                // example, Of<IUserDataLayer>(typeof(ISector)) also casts to ISector.
                return _types.Any(fromType.IsAssignableFrom);
            }

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                var method = (MethodInfo)call.MethodBase;
                var name = method.Name;
                object result = null;
                if (name == "Equals")
                {
                    // Equality is reference identity with this proxy.
                    result = ReferenceEquals(GetTransparentProxy(), call.Args[0]);
                }
                else if (name == "GetHashCode")
                {
                    // The hash code is the RealProxy object's own.
                    result = GetHashCode();
                }
                else if (name == "ToString")
                {
                    result = _types[0].Name;
                }
                else if (name.StartsWith("set_") && call.ArgCount == 1)
                {
                    // "set_ProjectId" is stored under "ProjectId", so a later get returns the
                    // value that was set.
                    Values[name.Substring(4)] = call.Args[0];
                }
                else if (name.StartsWith("get_") && call.ArgCount == 0)
                {
                    // A missing key leaves result null, and the value-type default below then
                    // applies.
                    Values.TryGetValue(name.Substring(4), out result);
                }
                else if (name.StartsWith("add_"))
                {
                    Delegate added;
                    _events.TryGetValue(name.Substring(4), out added);
                    // Delegate.Combine with a null first argument returns the added handler, so
                    // the first subscription needs no special case.
                    _events[name.Substring(4)] = Delegate.Combine(added, (Delegate)call.Args[0]);
                }
                else if (name.StartsWith("remove_"))
                {
                    Delegate removed;
                    _events.TryGetValue(name.Substring(7), out removed);
                    // Removing the last handler leaves null, which Raise treats as no handlers.
                    _events[name.Substring(7)] = Delegate.Remove(removed, (Delegate)call.Args[0]);
                }
                else
                {
                    // Recorded before answering, so the call is listed even if the answering
                    // function throws.
                    Calls.Add(Tuple.Create(name, call.Args));
                    Values.TryGetValue(name, out result);
                    // A stored value that is not a Func is returned as is, which gives the method
                    // a fixed answer.
                    var function = result as Func<object[], object>;
                    if (function != null)
                    {
                        result = function(call.Args);
                    }
                }

                // A null answer for a value-type return becomes its default, e.g. 0 or false, so
                // callers never unbox null.
                if (result == null && method.ReturnType.IsValueType && method.ReturnType != typeof(void))
                {
                    result = Activator.CreateInstance(method.ReturnType);
                }
                // No out or ref arguments are returned, and the call context is passed back
                // unchanged.
                return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}
