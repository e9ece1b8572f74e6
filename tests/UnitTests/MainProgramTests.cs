using System;
using System.Collections.Generic;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using WmuxLogin;
using Xunit;

namespace UnitTests
{
    /// <summary>
    /// The main program's (004) plumbing that runs without WPF: the window factory keeps one window per
    /// view type, device and identifier (a second request brings it to the front; CloseWindow forgets it),
    /// and the service locator creates each factory once, through the module provider that 016 supplies.
    /// The login flow below WPF is in LoginFlowTests.
    /// </summary>
    [Collection("Caliburn IoC")]
    public class MainProgramTests : IDisposable
    {
        private readonly Func<Type, string, object> _previousGetInstance = IoC.GetInstance;
        private readonly Provider _provider = new Provider();
        private readonly Windows _windowManager = new Windows();

        public MainProgramTests()
        {
            var services = new Dictionary<Type, object>
            {
                { typeof(IPelveTroProvider), _provider },
                { typeof(IWindowManager), _windowManager }
            };
            IoC.GetInstance = (type, key) => services.TryGetValue(type, out var service) ? service : null;
        }

        public void Dispose()
        {
            IoC.GetInstance = _previousGetInstance;
        }

        [Fact]
        public void WindowFactoryKeepsOneWindowPerTypeAndDevice()
        {
            var factory = new WindowFactory();

            var first = factory.CreateOrShowWindow<PerformanceViewModel>((IDevice)null);
            var again = factory.CreateOrShowWindow<PerformanceViewModel>((IDevice)null);

            Assert.Same(first, again);
            Assert.Equal(1, _windowManager.Shown);
            Assert.Equal(2, ((Window)first).BroughtToFront);
            Assert.Equal(1, factory.WindowCounter);

            factory.CloseWindow(new WindowKey(typeof(PerformanceViewModel), "device", string.Empty));
            Assert.Equal(0, factory.WindowCounter);
            Assert.NotSame(first, factory.CreateOrShowWindow<PerformanceViewModel>((IDevice)null));
        }

        /// <summary>The link budget calculator page that the main screens open (016 MainScreenBase, 011 frmMDI) is in DATA beside the program.</summary>
        [Fact]
        public void TheLinkBudgetCalculatorPageIsBesideTheProgram()
        {
            string page = System.IO.File.ReadAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "DATA", "Link Budget Calculator.htm"));

            Assert.Contains("Fade margin", page);
        }

        /// <summary>The HSU-direct screen's interference scan (016) whose script cannot start: the run ends, so a scan can start again.</summary>
        [Fact]
        public void AScanWhoseScriptCannotStartEndsTheRun()
        {
            var cancellation = new PelveTro.MainScreen.ViewModels.InterferenceCancellationViewModel();
            int changes = 0;
            cancellation.PropertyChanged += (s, e) => { if (e.PropertyName == "IsInProcess") System.Threading.Interlocked.Increment(ref changes); };

            cancellation.StartScanCommand.Execute(null);

            Assert.True(LoginFlowTests.Eventually(() => changes == 2 && !cancellation.IsInProcess), "the run ended");
            Assert.True(cancellation.StartScanCommand.CanExecute(null));
        }

        [Fact]
        public void ServiceLocatorCreatesEachFactoryOnceThroughTheModuleProvider()
        {
            var locator = new ServiceLocator();

            var singletons = locator.ServiceFactory<ISingletoneServiceFactory>();

            Assert.Same(singletons, locator.ServiceFactory<ISingletoneServiceFactory>());
            Assert.Equal(1, _provider.FactoriesMade);
            Assert.NotNull(locator.ServiceFactory<IAppAdministrationService>());
        }

        /// <summary>Named as the view model the factory opens per device (the switch is on the type's name).</summary>
        private sealed class PerformanceViewModel : Window
        {
        }

        private class Window : IMultiWindowItem
        {
            public int BroughtToFront;
            public Action CloseItem { get; set; }
            public void TryClose() { }
            public void BringToFront() { BroughtToFront++; }
        }

        private sealed class Windows : IWindowManager
        {
            public int Shown;
            public bool? ShowDialog(object rootModel, object context = null, IDictionary<string, object> settings = null) { Shown++; return true; }
            public void ShowWindow(object rootModel, object context = null, IDictionary<string, object> settings = null) { Shown++; }
        }

        private sealed class Singletons : ISingletoneServiceFactory
        {
            public T Service<T>() where T : class, ISingletoneService { return null; }
            public void RemoveAllServices() { }
            public void RemoveService<T>() where T : ISingletoneService { }
        }

        /// <summary>The module provider (016's PelveTroProvider) as far as the factory and locator ask it.</summary>
        private sealed class Provider : IPelveTroProvider
        {
            public int FactoriesMade;
            public IMultiWindowItem GetPerfMonWindow(IDevice device, WindowKey key) { return new PerformanceViewModel(); }
            public IMultiWindowItem GetActiveAlarmsWindow(IDevice device, WindowKey key) { return new Window(); }
            public IMultiWindowItem GetRecentEventsWindow(IDevice device, WindowKey key) { return new Window(); }
            public IMultiWindowItem GetWfHostWindow(WindowKey key, Dictionary<WindowKey, IMultiWindowItem> windowsList) { return new Window(); }
            public IMultiWindowItem GetWfHostWindow(ISectorDialog swuMgr) { return new Window(); }
            public IMultiWindowItem GetUploadMobilitySettingsViewModel(WindowKey key) { return new Window(); }
            public IMultiWindowItem GetConfigurationUploadWindow(IDevice device, WindowKey key, IBackupConfiguration config) { return new Window(); }
            public IScreen GetMainScreenWindow<T>(object parent) { return null; }
            public ICommunityViewModel GetCommunityWindow(IDevice device, string currentRwCommunity) { return null; }
            public IEditSnmpUserViewModel GetEditSnmpUserWindow(IDevice device, string snmpPassword) { return null; }
            public IMultiWindowItem GetBridgeTableWindow(IDevice device, WindowKey key) { return new Window(); }
            public ISectorDialog GetOldSwuWindow(List<string> ips) { return null; }
            public IServiceFactory GetServiceFactory<T>() { FactoriesMade++; return new Singletons(); }
        }
    }
}
