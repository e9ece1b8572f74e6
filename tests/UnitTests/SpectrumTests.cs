/*
 * Tests the spectrum module's providers, commands, validation and services without WPF. Caliburn's
 * IoC lookup is replaced by a dictionary, so SpectrumDataFactory finds whatever IDataAccess a test
 * registers through DataAccess. Device and data-layer objects are built by Fake, a RealProxy that
 * answers interface members from a value dictionary and records method calls, so tests can assert
 * the commands a provider sends. The factory caches a provider, so it is cleaned up before and
 * after every test. The previous IoC lookup is restored in Dispose. The class sits in the Caliburn
 * IoC collection, so xUnit does not run it in parallel with other tests in that collection, since
 * IoC.GetInstance is static.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Reflection;
using System.Runtime.Remoting;
using System.Runtime.Remoting.Messaging;
using System.Runtime.Remoting.Proxies;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxSpectrum;
using WmuxSpectrum.ViewModels;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// 014 WmuxSpectrum: the jobs that run without WPF (session choice, the three scans' commands,
    /// settings validation, device list, zoom service, event hub, entry point). The devices and the
    /// data layer are stand-ins built from their 005 interfaces (Fake below).
    /// </summary>
    [Collection("Caliburn IoC")]
    public class SpectrumTests : IDisposable
    {
        /// <summary>
        /// Maps a requested type to the object the replaced IoC lookup returns. Any type not
        /// registered yields null.
        /// </summary>
        private readonly Dictionary<Type, object> _services = new Dictionary<Type, object>();
        /// <summary>
        /// Saved when the instance is made, so Dispose can put back the lookup that was active
        /// before.
        /// </summary>
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;

        public SpectrumTests()
        {
            // Drops a provider cached by an earlier test, since the factory keeps one until
            // CleanUp, as the first test shows.
            SpectrumDataFactory.CleanUp();
            // IRuntimeSettings names WPF types (colours), which Mono cannot load: the device elements get none.
            IoC.GetInstance = (type, key) => _services.TryGetValue(type, out var service) ? service : null;
        }

        public void Dispose()
        {
            SpectrumDataFactory.CleanUp();
            IoC.GetInstance = _previousGetInstance;
        }

        // ---- jobs ----

        [Fact]
        public void FactoryChoosesTheProviderByDataLayerAndKeepsItUntilCleanUp()
        {
            var local = Device<IBtsPtp>("LOCAL1");
            var dataLayer = Fake.Of<IPtpDataLayer>();
            Fake.Get(dataLayer).Values["LocalDevice"] = local;
            Fake.Get(dataLayer).Values["RemoteDevice"] = Device<IRemoteDevice>("REMOTE1", accessible: false);
            DataAccess(dataLayer, "PtpDataLayer");

            // The data layer registered under PtpDataLayer makes the factory build the
            // point-to-point provider.
            var provider = SpectrumDataFactory.GetSpectrumDataProvider();

            Assert.Equal("PointToPointSpectrumDataProvider", provider.GetType().Name);
            Assert.Same(provider, SpectrumDataFactory.GetSpectrumDataProvider());
            Assert.Same(provider.Communication, SpectrumDataFactory.Communicator);
            Assert.Same(local, provider.MainDeviceElement.Model);
            SpectrumDataFactory.CleanUp();
            // After CleanUp the factory builds a new provider instead of returning the cached one.
            Assert.NotSame(provider, SpectrumDataFactory.GetSpectrumDataProvider());
        }

        [Fact]
        public void SectorScanOfCheckedTerminalsSendsOneRemoteCommandPerMacThroughTheBaseStation()
        {
            var bts = Device<IBtsSector>("BTS1");
            var cpe = Device<ICpeRemote>("CPE1", mac: "00:20:A6:11:22:33");
            var sector = Fake.Of<ISector>();
            Fake.Get(sector).Values["Bts"] = bts;
            Fake.Get(sector).Values["Cpes"] = new ObservableCollection<ICpeRemote> { cpe };
            DataAccess(sector, "Sector");
            var provider = SpectrumDataFactory.GetSpectrumDataProvider();
            var notices = new List<SpectrumMessageTypes>();
            provider.Communication.ErrorNotification += notices.Add;
            // Init builds the remote device list from the sector's Cpes, which is why it holds
            // exactly the one terminal.
            provider.Init();

            provider.EntireSectorChecked = false;
            provider.IsSpectrumConfigValid = true;
            provider.MinFrequency = 5000;
            provider.MaxFrequency = 5100;
            provider.SpectrumTimeOut = 60;
            // With EntireSectorChecked false, only the terminals checked here are scanned.
            provider.RemoteDeviceList.Single().IsChecked = true;
            provider.StartSpectrumProcess();

            // The handler does not cancel, so after the single warning the scan goes on.
            Assert.Equal(SpectrumMessageTypes.SingleSpectrumWarning, Assert.Single(notices));
            var set = Fake.Get(bts).Calls.Single(c => c.Item1 == "SetAttributeData");
            Assert.Equal(MibAttributes.ServiceCommandStr, set.Item2[0]);
            // The command carries, after two leading fields, the terminal's MAC, the minimum and
            // maximum frequency and the time-out set above.
            Assert.Equal("8,1,00:20:A6:11:22:33,5000,5100,60", set.Item2[1]);
            Assert.Equal(BLConsts.eMPBLInterrupts.SERVICE_CMD, Fake.Get(bts).Calls.Single(c => c.Item1 == "SetDataRequest").Item2[0]);
            // The command goes to the base station only; the terminal receives none.
            Assert.Empty(Fake.Get(cpe).Calls.Where(c => c.Item1 == "SetAttributeData"));
            provider.CleanUp();
        }

        [Fact]
        public void TerminalScanWarnsAndSendsNothingWhenTheUserCancels()
        {
            // A point-to-point terminal; the direct terminal's provider reads the screen's work area
            // (WPF) when it is built, so it cannot be made here.
            var provider = PointToPointProvider(Device<ICpePtp>("LOCAL2"), out var local);
            // Any notice cancels, as if the user had declined the warning. The provider must then
            // send nothing and not count as scanning.
            provider.Communication.ErrorNotification += notice => provider.IsUserCanceled = true;
            provider.IsSpectrumConfigValid = true;
            // Each chained assignment sets both the scan limit and the band limit to the same
            // value.
            provider.MinFrequency = provider.MinBandFrequency = 5000;
            provider.MaxFrequency = provider.MaxBandFrequency = 5100;

            provider.StartSpectrumProcess();

            Assert.True(provider.IsUserCanceled);
            Assert.DoesNotContain(Fake.Get(local).Calls, c => c.Item1 == "SetDataRequest");
            Assert.False(provider.IsSpectrumInProcess);
        }

        [Fact]
        public void PointToPointScanSendsTheScanCommandAndWaitsForTheScanTime()
        {
            var provider = PointToPointProvider(Device<IBtsPtp>("LOCAL3"), out var local);
            ResultCallback<IUIResponse> answer = null;
            // Fake calls a Func stored under a method name with the call's arguments. This one
            // keeps the result callback, the second argument, so the test can answer the request
            // later.
            Fake.Get(local).Values["SetDataRequest"] = (Func<object[], object>)(args => { answer = (ResultCallback<IUIResponse>)args[1]; return null; });
            var inProcess = new List<bool>();
            provider.Communication.OnSpectrumInProcess += inProcess.Add;
            provider.IsSiteSurvayModeActive = true;   // settings need no check, band = scan range
            provider.MinFrequency = 5470;
            provider.MaxFrequency = 5720;
            provider.SpectrumTimeOut = 120;

            provider.StartSpectrumProcess();

            var set = Fake.Get(local).Calls.Single(c => c.Item1 == "SetAttributeData");
            Assert.Equal(MibAttributes.ServiceCommandStr, set.Item2[0]);
            // Here the command is one leading field followed by the minimum, the maximum and the
            // scan time.
            Assert.Equal("6,5470,5720,120", set.Item2[1]);
            Assert.Equal(BLConsts.eMPBLInterrupts.intSET_OPERATION, Fake.Get(local).Calls.Single(c => c.Item1 == "SetDataRequest").Item2[0]);
            Assert.True(provider.IsSpectrumInProcess);
            // While a scan runs, no new scan can be started.
            Assert.False(provider.CanStartSpectrum);

            // A failed start ends the wait and tells the user.
            var notices = new List<SpectrumMessageTypes>();
            provider.Communication.ErrorNotification += notices.Add;
            // An answer carrying an error text and no result counts as a failed start.
            answer(new AsyncResponceEventArgs<IUIResponse>("timeout", null));
            Assert.False(provider.IsSpectrumInProcess);
            // OnSpectrumInProcess was raised once on start and once when the failure ended the
            // wait.
            Assert.Equal(new[] { true, false }, inProcess);
            Assert.Equal(SpectrumMessageTypes.SpectrumStartFailed, Assert.Single(notices));
        }

        [Fact]
        public void DeviceElementAsksForItsChartOnlyWhenNotBusy()
        {
            var provider = PointToPointProvider(Device<IBtsPtp>("LOCAL4"), out _);
            var element = provider.MainDeviceElement;
            var asked = new List<string>();
            provider.Communication.ShowDeviceDataInChart += asked.Add;

            element.ShowDeviceDataInChartCommand.Execute(null);
            element.IsDeviceBusy = true;
            // While the device is busy the command does nothing, so only the first request reaches
            // the handler.
            element.ShowDeviceDataInChartCommand.Execute(null);

            // The request carries the device's serial, which Device also uses as the spectrum
            // element's name.
            Assert.Equal(new[] { "LOCAL4" }, asked);
            Assert.Equal("WmuxSpectrum.ViewModels.DeviceElementViewModelHbs", element.HelpID);
        }

        [Fact]
        public void ConfigTakesTheDeviceLimitsAndValidatesTheRange()
        {
            var provider = PointToPointProvider(Device<IBtsPtp>("LOCAL5"), out _);
            var config = new SpectrumConfigViewModel(provider);

            // From these limits the provider takes the band minimum as the scan minimum. The
            // maximum is min + 495 = 5395, and the time-out is the default.
            provider.Communication.UpdateConfigParams(new SpectrumRange { MinBandFreq = 4900, MaxBandFreq = 6000, MinCardFreq = 4900, MaxCardFreq = 5900 });
            Assert.Equal(4900, provider.MinFrequency);
            Assert.Equal(5395, provider.MaxFrequency);      // 495 MHz above the minimum
            Assert.Equal(120, provider.SpectrumTimeOut);     // default scan time
            // The indexer returns an empty string for a field that has no error.
            Assert.Equal(string.Empty, config["MaxFreq"]);  // no errors before a validation request

            provider.Communication.UserInvutValidationRequested();
            Assert.True(provider.IsSpectrumConfigValid);

            // 5400 - 4900 = 500 MHz fails while 495 passed. A time-out of 30 seconds falls below
            // its lower limit of 60.
            config.MaxFreq = 5400;
            config.TimeOut = 30;
            provider.Communication.UserInvutValidationRequested();
            Assert.False(provider.IsSpectrumConfigValid);
            Assert.Equal("Scanning range should be up to 500 MHz", config["MaxFreq"]);
            Assert.Equal("Range is 60 - 3600 sec", config["TimeOut"]);
        }

        [Fact]
        public void ChartServiceBroadcastsZoomAndScrollOnlyToSubscribers()
        {
            var service = new ChartService();
            service.Zoom(this, 5000, 5200);
            // A zoom with no ZoomChanged subscriber leaves MaxRange at 0.
            Assert.Equal(0, service.MaxRange);

            var zooms = new List<double>();
            object scrolled = null;
            service.ZoomChanged += (sender, min, max) => zooms.Add(max - min);
            service.ScrollOccured += sender => scrolled = sender;
            service.Zoom(this, 5000, 5200);
            service.Scroll("axis", 0.25);

            // One subscribed zoom raises one event, carrying the span 5200 - 5000 = 200.
            Assert.Equal(new[] { 200.0 }, zooms);
            Assert.Equal(5000, service.MinRange);
            Assert.Equal(0.25, service.LastScrollValue);
            Assert.Equal("axis", scrolled);
        }

        [Fact]
        public void CommunicationHubRelaysRequestsAndLooksUpElementsThroughThePanel()
        {
            var hub = new SpectrumCommunicationService();
            // With no lookup action set, the lookup fails.
            Assert.False(hub.GetChartElementBySerial("X", out var none));

            var shown = new List<Tuple<ISpectrumElement, bool, bool>>();
            hub.ShowSpectrumElementInChart += (element, active, request) => shown.Add(Tuple.Create(element, active, request));
            var data = Fake.Of<ISpectrumElement>();
            hub.ShowSpectrumElementInChartRequest(data);
            hub.GetChartElementBySerialAction = serial => null;

            // A request from outside raises the event with the element, false and true.
            Assert.Equal(Tuple.Create(data, false, true), shown.Single());
            Assert.True(hub.GetChartElementBySerial("X", out var element));
            // Once an action is set the lookup reports success and hands back whatever the action
            // returns, here null.
            Assert.Null(element);
        }

        [Fact]
        public void EntryPointIsTheTypeThatTheLoginProgramFindsAndItsWarningsAskToGoOn()
        {
            // 004: Assembly.Load("wmuxspectrum"), first type assignable to ISpectrumStandAloneProvider.
            Type[] types;
            try
            {
                types = typeof(SpectrumDataFactory).Assembly.GetTypes();
            }
            catch (ReflectionTypeLoadException e)
            {
                // GetTypes throws when some types cannot load. The exception still lists the ones
                // that did load, with null in place of the others.
                types = e.Types.Where(t => t != null).ToArray();   // the views need WPF
            }
            var providerType = types.First(t => typeof(ISpectrumStandAloneProvider).IsAssignableFrom(t));
            var provider = (ISpectrumStandAloneProvider)Activator.CreateInstance(providerType);
            // The provider hands out the same chart service on every read.
            Assert.Same(provider.ChartService, provider.ChartService);

            // GetMessageText returns the text for a message type, and its out flag tells whether
            // the user is asked to go on.
            Assert.Equal(GlobalResource.SpectrumHsuDirectConnectionWarning, SpectrumWindowViewModel.GetMessageText(SpectrumMessageTypes.DirectSpectrumWarning, out var ask));
            Assert.True(ask);
            Assert.Equal(GlobalResource.NoCommunicationToHbsError, SpectrumWindowViewModel.GetMessageText(SpectrumMessageTypes.NoCommunicationtoBts, out ask));
            Assert.False(ask);
        }

        // ---- stand-ins ----

        private void DataAccess(object layer, string layerProperty)
        {
            // The layer is stored under both DataLayer and the given property name, so the
            // provider finds it through either property.
            var dataAccess = Fake.Of<IDataAccess>();
            Fake.Get(dataAccess).Values["DataLayer"] = layer;
            Fake.Get(dataAccess).Values[layerProperty] = layer;
            _services[typeof(IDataAccess)] = dataAccess;
        }

        /// <summary>
        /// Builds the point-to-point provider around the given local device. The remote device is
        /// unreachable, and the local device is handed back as an out value for call checks.
        /// </summary>
        private ISpectrumDataProvider PointToPointProvider(ILocalDevice localDevice, out ILocalDevice local)
        {
            local = localDevice;
            var dataLayer = Fake.Of<IPtpDataLayer>();
            Fake.Get(dataLayer).Values["LocalDevice"] = local;
            Fake.Get(dataLayer).Values["RemoteDevice"] = Device<IRemoteDevice>("REMOTE", accessible: false);
            DataAccess(dataLayer, "PtpDataLayer");
            return SpectrumDataFactory.GetSpectrumDataProvider();
        }

        /// <summary>A reachable unit that supports spectrum scans, with its serial, MAC and empty spectrum data.</summary>
        private static T Device<T>(string serial, string mac = null, bool accessible = true) where T : class
        {
            // Besides T, the object also casts to IDevice and IHaveAntenna, through CanCastTo.
            var device = Fake.Of<T>(typeof(IDevice), typeof(IHaveAntenna));
            var product = Fake.Of<IProductDataMp>();
            Fake.Get(product).Values["SerialNumber"] = serial;
            Fake.Get(product).Values["MacAddress"] = mac;
            var support = Fake.Of<ISupportMp>();
            Fake.Get(support).Values["SpectrumSupported"] = true;
            var spectrum = Fake.Of<ISpectrumElement>();
            Fake.Get(spectrum).Values["UniqueName"] = serial;
            var values = Fake.Get(device).Values;
            values["Product"] = product;
            values["Support"] = support;
            // Remote devices are made unreachable through this flag. The default true makes the
            // device reachable.
            values["IsAccessible"] = accessible;
            values["SpectrumData"] = spectrum;
            values["StateMachine"] = Fake.Of<IPassiveStateMachine>();
            return device;
        }

        /// <summary>
        /// An object of any interface: properties return what Values holds (or what was set),
        /// methods are recorded in Calls and return Values[name] (a Func is called with the
        /// arguments), events keep their handlers. It can be cast to the interfaces it was made for.
        /// </summary>
        private sealed class Fake : RealProxy, IRemotingTypeInfo
        {
            private readonly Type[] _types;
            public readonly Dictionary<string, object> Values = new Dictionary<string, object>();
            public readonly List<Tuple<string, object[]>> Calls = new List<Tuple<string, object[]>>();
            public readonly Dictionary<string, Delegate> Events = new Dictionary<string, Delegate>();

            private Fake(Type type, Type[] others) : base(type)
            {
                // The first type is the one the proxy stands for. ToString reports its name, and
                // CanCastTo accepts it along with the extra types.
                _types = new[] { type }.Concat(others).ToArray();
            }

            public static T Of<T>(params Type[] others) where T : class
            {
                // Casting the transparent proxy to T is allowed because T is the proxy's own type.
                return (T)new Fake(typeof(T), others).GetTransparentProxy();
            }

            public static Fake Get(object proxy)
            {
                // Gets the Fake behind a proxy made by Of, to reach its Values, Calls and Events.
                return (Fake)RemotingServices.GetRealProxy(proxy);
            }

            public string TypeName { get; set; }

            public bool CanCastTo(Type fromType, object o)
            {
                // A cast succeeds when any listed type implements the type asked for. This is what
                // allows a device to also cast to IDevice.
                return _types.Any(fromType.IsAssignableFrom);
            }

            public override IMessage Invoke(IMessage msg)
            {
                var call = (IMethodCallMessage)msg;
                var method = (MethodInfo)call.MethodBase;
                var name = method.Name;
                object result = null;
                // Accessor names are cut to their prefix up to and including the first underscore,
                // for example get_Serial becomes get_. Names without an underscore are matched
                // whole.
                switch (name.Contains("_") ? name.Substring(0, name.IndexOf('_') + 1) : name)
                {
                    case "Equals":
                        // Equality is identity of the proxy itself, not of this Fake.
                        result = ReferenceEquals(GetTransparentProxy(), call.Args[0]);
                        break;
                    case "GetHashCode":
                        result = GetHashCode();
                        break;
                    case "ToString":
                        result = _types[0].Name;
                        break;
                    case "set_":
                        // The property name is the text after the four-character prefix, so a set
                        // is later returned by its get.
                        Values[name.Substring(4)] = call.Args[0];
                        break;
                    case "get_":
                        Values.TryGetValue(name.Substring(4), out result);
                        break;
                    case "add_":
                        // Handlers are combined per event name. An unknown name starts from null,
                        // which Delegate.Combine accepts.
                        Events.TryGetValue(name.Substring(4), out var added);
                        Events[name.Substring(4)] = Delegate.Combine(added, (Delegate)call.Args[0]);
                        break;
                    case "remove_":
                        Events.TryGetValue(name.Substring(7), out var removed);
                        Events[name.Substring(7)] = Delegate.Remove(removed, (Delegate)call.Args[0]);
                        break;
                    default:
                        // Every other method call is recorded in order with its arguments before
                        // its result is looked up.
                        Calls.Add(Tuple.Create(name, call.Args));
                        Values.TryGetValue(name, out result);
                        var function = result as Func<object[], object>;
                        if (function != null)
                            result = function(call.Args);
                        break;
                }

                // A value-typed member with nothing stored returns its default, such as false or
                // 0, instead of null.
                if (result == null && method.ReturnType.IsValueType && method.ReturnType != typeof(void))
                    result = Activator.CreateInstance(method.ReturnType);
                return new ReturnMessage(result, null, 0, call.LogicalCallContext, call);
            }
        }
    }
}
