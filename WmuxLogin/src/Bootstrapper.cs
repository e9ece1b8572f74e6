/*
 * Sets up the application's container and lifetime around WPF startup. OnConfigure registers data
 * access, settings, a ServiceLocator and a WindowFactory, plus handlers that load provider
 * assemblies by name on first request through CreateRelevantAssemblyType, which also registers
 * each loaded assembly's views and view models with the container. ServiceLocator and
 * WindowFactory cache what they create in dictionaries, factories by interface name and windows by
 * WindowKey, so repeated requests reuse one instance. OnStartup restores the persisted property
 * table from isolated storage, falls back to the container's bootstrap settings if that fails, and
 * normalizes the SNMP login options before base startup runs; OnExit writes the table back.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.IO;
using System.IO.IsolatedStorage;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Core;
using LogoFX.Infra.MarkupExtensions;
using LogoFX.Localization;
using RennoVex.Core;
using WmuxBusinessLogic;
using WmuxBusinessLogicCS.Utilites;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Services;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Fta;
using WmuxDALImpl.Fta;
using VelmeVan.Pages.ViewModels;
using ZalmeRio.Ftps;

namespace WmuxLogin
{
    /// <summary>
    /// Hands out service factories lazily: each factory is built on the first request for its
    /// interface and then reused for the lifetime of this locator.
    /// </summary>
    public class ServiceLocator : IServiceLocator
    {
        /// <summary>
        /// Cache of factories already built, keyed by the interface's short type name.
        /// </summary>
        private readonly Dictionary<string, IServiceFactory> _factoriesDictionary;

        /// <summary>
        /// Builders for each supported factory, keyed the same way; a factory type missing here
        /// cannot be served.
        /// </summary>
        private readonly Dictionary<string, Func<IServiceFactory>> _creator;

        public T ServiceFactory<T>() where T : class, IServiceFactory
        {
            // Only the short name is used as the key, so two interfaces with the same name in
            // different namespaces would share one entry.
            var factoryName = typeof(T).Name;

            if (_factoriesDictionary.ContainsKey(factoryName))
            {
                return _factoriesDictionary[factoryName] as T;
            }
            // First request: run the builder and cache its result. An interface with no builder
            // makes the dictionary indexer throw KeyNotFoundException.
            _factoriesDictionary[factoryName] = _creator[factoryName]();
            return _factoriesDictionary[factoryName] as T;
        }

        public ServiceLocator()
        {
            _factoriesDictionary = new Dictionary<string, IServiceFactory>();
            // The first two creators go through IPelveTroProvider, so asking for either of them
            // loads the pelvetro assembly the first time.
            _creator = new Dictionary<string, Func<IServiceFactory>>
            {
                {typeof (ICommandsServiceFactory).Name,() => IoC.Get<IPelveTroProvider>().GetServiceFactory<ICommandsServiceFactory>()},
               {typeof (ISingletoneServiceFactory).Name, ()=> IoC.Get<IPelveTroProvider>().GetServiceFactory<ISingletoneServiceFactory>()},
               {typeof (IAppAdministrationService).Name,()=> new AppAdministrationService()}
            };
        }
    }

    /// <summary>
    /// Keeps at most one open window per combination of window type, device id and identifier,
    /// bringing an existing window to the front instead of opening a second one.
    /// </summary>
    public class WindowFactory : IWindowFactory
    {
        /// <summary>
        /// Registry of open windows; entries are added when a window is shown and removed through
        /// CloseWindow or CloseAllWindows.
        /// </summary>
        private readonly Dictionary<WindowKey, IMultiWindowItem> _windowsList = new Dictionary<WindowKey, IMultiWindowItem>();

        /// <summary>
        /// Convenience overload that discards whether the window was newly created.
        /// </summary>
        public IMultiWindowItem CreateOrShowWindow<T>(List<IDevice> deviceList, string identifier = null) where T : class, IMultiWindowItem
        {
            bool isNew;
            return CreateOrShowWindow<T>(deviceList, out isNew, identifier);
        }

        public T CreateOrShowWindow<T>(List<IDevice> deviceList, out bool isNewOne, string identifier = null) where T : class, IMultiWindowItem
        {
            isNewOne = false;
            // The device list itself is not part of the key, so every list-based window of one
            // type with one identifier shares a single entry regardless of which devices are
            // passed.
            var deviceId = "deviceList";
            // A null identifier is stored as empty, so null and empty select the same window.
            identifier = identifier ?? string.Empty;
            var captureKey = new WindowKey(typeof(T), deviceId, identifier);
            // An existing match is looked up again by a freshly built key holding the same type,
            // device id and identifier, then raised.
            if (_windowsList.Keys.Any(item => item.HaveSameProps(typeof(T), deviceId, identifier)))
            {
                _windowsList[captureKey].BringToFront();
                return _windowsList[captureKey] as T;
            }
            IMultiWindowItem newWindowItem = null;
            isNewOne = true;
            // Dispatches on the requested interface's short name; each supported name maps to a
            // provider method that builds the window for this key.
            switch (typeof(T).Name)
            {
                case "ISpectrumMainWindow":
                    newWindowItem = IoC.Get<ISpectrumStandAloneProvider>().GetSpectrumViewWindow(captureKey);
                    break;
                case "ISwuMainWindow":
                    newWindowItem = IoC.Get<ISwuStandAloneProvider>().GetSwUpgradeMainScreen(captureKey);
                    break;
                case "IBulkBackup":
                    newWindowItem = IoC.Get<ISwuStandAloneProvider>().GetBackupMainScreen(captureKey);
                    break;
                default:
                    // Unsupported types return null without showing anything or touching the
                    // registry, although isNewOne is already true here.
                    return default(T);
            }
            // Shown and raised before being registered, so an exception from showing leaves no
            // registry entry behind.
            IoC.Get<IWindowManager>().ShowWindow(newWindowItem);
            newWindowItem.BringToFront();
            _windowsList.Add(captureKey, newWindowItem);
            return newWindowItem as T;
        }

        public IMultiWindowItem CreateOrShowWindow<T>(IDevice device, string identifier = null, object state = null) where T : class, IMultiWindowItem
        {
            // CPE devices are keyed by their numeric CpeId in invariant culture (CpeId 42 gives
            // "42"); every other device shares the single id "device", so non-CPE windows of one
            // type and identifier collide.
            var deviceId = device is ICpe ? ((ICpe)device).CpeId.ToString(CultureInfo.InvariantCulture) : "device";
            identifier = identifier ?? string.Empty;
            var captureKey = new WindowKey(typeof(T), deviceId, identifier);
            if (_windowsList.Keys.Any(item => item.HaveSameProps(typeof(T), deviceId, identifier)))
            {
                _windowsList[captureKey].BringToFront();
                return _windowsList[captureKey];
            }
            IMultiWindowItem newWindowItem = null;
            switch (typeof(T).Name)
            {
                case "PerformanceViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetPerfMonWindow(device, captureKey);
                    break;
                case "ActiveAlarmsViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetActiveAlarmsWindow(device, captureKey);
                    break;
                case "RecentEventsViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetRecentEventsWindow(device, captureKey);
                    break;
                // This window's provider receives the registry itself, not a device.
                case "IWFHostScreenViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetWfHostWindow(captureKey, _windowsList);
                    break;
                case "UploadMobilitySettingsViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetUploadMobilitySettingsViewModel(captureKey);
                    break;
                    // state is cast to IBackupConfiguration, so callers opening this window must
                    // pass that type (or null).
                    case "ConfigurationRestoreViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetConfigurationUploadWindow(device, captureKey, (IBackupConfiguration)state);
                    break;
                case "BridgeTableViewModel":
                    newWindowItem = IoC.Get<IPelveTroProvider>().GetBridgeTableWindow(device, captureKey);
                    break;
                default:
                    // Unsupported view model names return null with nothing shown or registered.
                    return null;
            }
            IoC.Get<IWindowManager>().ShowWindow(newWindowItem);
            newWindowItem.BringToFront();
            _windowsList.Add(captureKey, newWindowItem);
            return newWindowItem;
        }

        public bool IsWindowOpened<TWinType>(IDevice device, string identifier = null)
        {
            // A null device maps to "deviceList", the same id the list-based CreateOrShowWindow
            // uses, so this also reports list windows.
            var deviceId = "deviceList";
            if (device != null)
            {
                deviceId = device is ICpe ? ((ICpe)device).CpeId.ToString(CultureInfo.InvariantCulture) : "device";
            }
            // Unlike the create methods, the identifier is passed through as given rather than
            // defaulted to empty.
            return _windowsList.Keys.Any(item => item.HaveSameProps(typeof(TWinType), deviceId, identifier));
        }

        public int WindowCounter
        {
            get { return _windowsList.Keys.Count(); }
        }

        public void CloseAllWindows()
        {
            try
            {
                // Keys are copied to a list first so the dictionary can change while windows close
                // without invalidating the loop.
                _windowsList.Keys.ToList().ForEach(a =>
                {
                    _windowsList[a].TryClose();
                });
                // Runs only if every TryClose returned normally; an exception stops the loop,
                // leaves the remaining entries registered and is only logged.
                _windowsList.Clear();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace,e.Message);
            }

        }

        /// <summary>
        /// Only drops the registry entry so the same key can be opened again; it does not close the
        /// window.
        /// </summary>
        public void CloseWindow(WindowKey capturedKey)
        {
            try
            {
                if (_windowsList.ContainsKey(capturedKey))
                {
                    _windowsList.Remove(capturedKey);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
    }

    /// <summary>
    /// Bootstrapper whose root view model is PelveTroViewModel; it configures the container, loads
    /// plug-in assemblies on demand and persists application properties between runs.
    /// </summary>
    public class PelveTroBootstrapper : SimpleBootstrapper<WmuxLogin.Shell.ViewModels.PelveTroViewModel>
    {
        /// <summary>
        /// Cache of provider instances created from dynamically loaded assemblies, keyed by
        /// interface short name.
        /// </summary>
        private readonly Dictionary<string, object> _assemblyCreator = new Dictionary<string, object>();

        /// <summary>
        /// NMSMM_PROPS is the isolated-storage file name, PERSISTENT_PROPS and RUNTIME_SETTINGS are
        /// keys into the application property table, WMUX_COMMONCS_DLL is the assembly holding
        /// localized resources.
        /// </summary>
        private const string NMSMM_PROPS = "nmsmm.props", PERSISTENT_PROPS = "PersistentProps", RUNTIME_SETTINGS = "RuntimeSettings", WMUX_COMMONCS_DLL = "wmuxcommoncs";

        private IRuntimeSettings _runtimeSettings;

        private SimpleContainer _container;
        private IDebugHsuMultiplier _debugHsuMultiplier;

        protected override void OnConfigure(SimpleContainer containerBuilder)
        {
            // Kept so RegisterViewsAndViewModels can register types from assemblies loaded after
            // configuration.
            _container = containerBuilder;
            base.OnConfigure(containerBuilder);
            containerBuilder.RegisterSingleton(typeof(IDataAccess), null, typeof(CBLController));
            // The concrete RuntimeSettings singleton is only reachable under the "Bootstrap" key;
            // it is the fallback used when persisted settings cannot be loaded.
            containerBuilder.RegisterSingleton(typeof(IRuntimeSettings), "Bootstrap", typeof(RuntimeSettings));
            // Unkeyed IRuntimeSettings requests read the property at resolve time, so they return
            // null until OnStartup assigns it; ISwuSettings resolves to the same object.
            containerBuilder.RegisterHandler(typeof(IRuntimeSettings), null, () => RuntimeSettings);
            containerBuilder.RegisterHandler(typeof(ISwuSettings), null, () => RuntimeSettings);
            containerBuilder.RegisterHandler(typeof(IDebugHsuMultiplier), null, () => HsuMultiplier);
            containerBuilder.RegisterSingleton(typeof(IServiceLocator), null, typeof(ServiceLocator));
            containerBuilder.RegisterSingleton(typeof(IWindowFactory), null, typeof(WindowFactory));
            // Each provider handler goes through CreateRelevantAssemblyType, which loads its
            // assembly on first resolution and returns the cached instance afterwards.
            containerBuilder.RegisterHandler(typeof(ISwuStandAloneProvider), null,
                                             CreateRelevantAssemblyType<ISwuStandAloneProvider>);
            containerBuilder.RegisterHandler(typeof(ISpectrumStandAloneProvider), null,
                                             CreateRelevantAssemblyType<ISpectrumStandAloneProvider>);
            containerBuilder.RegisterHandler(typeof(IPtp2KStandAloneProvider), null,
                                             CreateRelevantAssemblyType<IPtp2KStandAloneProvider>);
            containerBuilder.RegisterHandler(typeof(IPelveTroProvider), null,
                                             CreateRelevantAssemblyType<IPelveTroProvider>);
            containerBuilder.RegisterHandler(typeof(IKmzFileCreator), null,
                                             CreateRelevantAssemblyType<IKmzFileCreator>);
            containerBuilder.RegisterSingleton(typeof(FtpsServerWrapper), null, typeof(FtpsServerWrapper));
            containerBuilder.RegisterSingleton(typeof(IFtaSharedDataService), null, typeof(FtaSharedDataService));

            // Localization reads resources from the assembly named by WMUX_COMMONCS_DLL, loaded by
            // name when the delegate runs.
            LocalizationManager.GetAssemblyNames = () => new[] { Assembly.Load(WMUX_COMMONCS_DLL).CodeBase };
        }

        /// <summary>
        /// Resolves a provider interface to an instance of the first type in its plug-in assembly
        /// that implements it, creating it with its parameterless constructor and caching it by
        /// interface name.
        /// </summary>
        private T CreateRelevantAssemblyType<T>()
        {
            var typeToCreateFrom = typeof(T).Name;
            if (_assemblyCreator.ContainsKey(typeToCreateFrom))
            {
                // Cached instances return here, so view registration and resource merging happen
                // only once per provider.
                return (T)_assemblyCreator[typeToCreateFrom];
            }
            Assembly assemblyToCreate = null;
            if (typeToCreateFrom.Equals(typeof(ISwuStandAloneProvider).Name))
            {
                assemblyToCreate = Assembly.Load(new AssemblyName("brirenor"));
                // First throws InvalidOperationException if the assembly has no implementing type.
                var swuType = assemblyToCreate.GetTypes().First(b => typeof(T).IsAssignableFrom(b));
                _assemblyCreator[typeToCreateFrom] = (T)Activator.CreateInstance(swuType);
            }
            // Every provider type registered in OnConfigure has a branch in this chain, so
            // assemblyToCreate is set before view registration below.
            if (typeToCreateFrom.Equals(typeof(IKmzFileCreator).Name))
            {
                assemblyToCreate = Assembly.Load(new AssemblyName("wmuxkmz"));
                var kmzType = assemblyToCreate.GetTypes().First(b => typeof(T).IsAssignableFrom(b));
                _assemblyCreator[typeToCreateFrom] = (T)Activator.CreateInstance(kmzType);
            }
            else if (typeToCreateFrom.Equals(typeof(ISpectrumStandAloneProvider).Name))
            {
                assemblyToCreate = Assembly.Load(new AssemblyName("wmuxspectrum"));
                var spectrumType = assemblyToCreate.GetTypes().First(b => typeof(T).IsAssignableFrom(b));
                _assemblyCreator[typeToCreateFrom] = (T)Activator.CreateInstance(spectrumType);
            }
            else if (typeToCreateFrom.Equals(typeof(IPtp2KStandAloneProvider).Name))
            {
                assemblyToCreate = Assembly.Load(new AssemblyName("seltavel"));
                var ptpType = assemblyToCreate.GetTypes().First(b => typeof(T).IsAssignableFrom(b));
                _assemblyCreator[typeToCreateFrom] = (T)Activator.CreateInstance(ptpType);
            }
            else if (typeToCreateFrom.Equals(typeof(IPelveTroProvider).Name))
            {
                // Loading this provider also merges two resource dictionaries from the same
                // assembly into application resources.
                assemblyToCreate = Assembly.Load(new AssemblyName("pelvetro"));
                var shellType = assemblyToCreate.GetTypes().First(b => typeof(T).IsAssignableFrom(b));
                _assemblyCreator[typeToCreateFrom] = (T)Activator.CreateInstance(shellType);

                //load resources
                ResourceDictionary srcDict = new ResourceDictionary();
                string packPath = "pack://application:,,,/PelveTro;component\\Converters.xaml";

                ResourceDictionary srcDictChart = new ResourceDictionary();
                string packPathChart = "pack://application:,,,/PelveTro;component\\Utilization/chartstyles.xaml";

                // A failure to load or merge either dictionary is logged and does not stop the
                // provider from being returned; if the first fails, the second is not attempted.
                try
                {
                    srcDict.Source = new Uri(packPath, UriKind.Absolute);
                    Application.Resources.MergedDictionaries.Add(srcDict);

                    srcDictChart.Source = new Uri(packPathChart, UriKind.Absolute);
                    Application.Resources.MergedDictionaries.Add(srcDictChart);
                }
                catch (Exception e)
                {
                    ErrorLogger.addToLog(e.StackTrace, "CreateRelevantAssemblyType() failed to merge resources:  " + e.Message);
                }

            }

            // Makes the new assembly's views and view models resolvable from the container and
            // visible to Caliburn.Micro's view location.
            RegisterViewsAndViewModels<WmuxLogin.Shell.ViewModels.PelveTroViewModel>(assemblyToCreate);
            return (T)_assemblyCreator[typeToCreateFrom];
        }

        private void RegisterViewsAndViewModels<T>(Assembly assembly)
        {
            // View models qualify when the name ends in "ViewModel", the namespace ends in
            // "ViewModels" and the type implements INotifyPropertyChanged; the root view model
            // type T is excluded.
            assembly.GetTypes().Where(type => type != typeof(T)
                                                                                    && type.Name.EndsWith("ViewModel"))
                .Where(type => !string.IsNullOrWhiteSpace(type.Namespace) && type.Namespace != null && type.Namespace.EndsWith("ViewModels"))
                .Where(type => type.GetInterface(typeof(INotifyPropertyChanged).Name, false) != null)
                .Apply(a => _container.RegisterPerRequest(a, null, a));

            // Views qualify when the name ends in "View" and the namespace ends in "Views"; both
            // kinds are registered per request, so each resolve yields a new instance.
            assembly.GetTypes().Where(type => type.Name.EndsWith("View"))
                .Where(type => !string.IsNullOrWhiteSpace(type.Namespace) && type.Namespace != null && type.Namespace.EndsWith("Views"))
                .Apply(a => _container.RegisterPerRequest(a, null, a));

            AssemblySource.Instance.Add(assembly);
        }

        protected override IEnumerable<Assembly> SelectAssemblies()
        {
            // Scans every assembly this executable references, the executable itself and the base
            // selection, with duplicates removed.
            return (Assembly.GetExecutingAssembly().GetReferencedAssemblies().Select(Assembly.Load).Concat(new[] { Assembly.GetExecutingAssembly() }).Union(base.SelectAssemblies())).Distinct();
        }

        /// <summary>
        /// Called when an unhandled exception occurs.
        /// </summary>
        /// <param name="sender">The event sender</param>
        /// <param name="e">The event args</param>
        protected override void OnUnhandledException(object sender, DispatcherUnhandledExceptionEventArgs e)
        {
            // Marking the exception handled keeps the application running; the log buffer is
            // flushed at once so the entry is written.
            e.Handled = true;
            ErrorLogger.addToLog(e.Exception.StackTrace, e.Exception.Message);
            ErrorLogger.EmptyTheBuffer();
        }

        public override string ModulesPath
        {
            get
            {
                // Modules are read from the shared temporary folder path in GlobalConsts.
                return GlobalConsts.NmsTempFolderPath;
            }
        }

        public IRuntimeSettings RuntimeSettings
        {
            get { return _runtimeSettings; }
            set
            {
                _runtimeSettings = value;
            }
        }

        public IDebugHsuMultiplier HsuMultiplier
        {
            get
            {
                // Created on first access and reused afterwards.
                return _debugHsuMultiplier ?? (_debugHsuMultiplier = new DebugHsuMultiplier());
            }
        }

        protected override void OnStartup(object sender, StartupEventArgs e)
        {
            // Ensures the persistent table exists before loading into it and before the
            // TypeDescriptor provider is attached.
            if (Application.Properties[PERSISTENT_PROPS] == null)
            {
                Application.Properties[PERSISTENT_PROPS] = new DynamicObjectTable();
            }

            TypeDescriptor.AddProvider(new DynamicObjectTableProvider(Application.Properties, null), Application.Properties);
            try
            {
                var store = IsolatedStorageFile.GetStore(IsolatedStorageScope.User | IsolatedStorageScope.Assembly, null, null);

                // OpenOrCreate means a first run gets an empty file rather than an exception.
                using (var stream = new IsolatedStorageFileStream(NMSMM_PROPS, FileMode.OpenOrCreate, store))
                {
                    // The stream is loaded first, then its stored entry is applied to the
                    // persistent table; any failure in either step takes the catch path.
                    ElementStateOperations.Load(stream);
                    ElementStateOperations.Load(PERSISTENT_PROPS, Application.Properties[PERSISTENT_PROPS]);
                }
            }
            catch (Exception)
            {
                ((DynamicObjectTable)Application.Properties[PERSISTENT_PROPS])[RUNTIME_SETTINGS] = IoC.GetInstance(typeof(IRuntimeSettings), "Bootstrap");
            }
            finally
            {
                // Whatever the catch path left, or what loading restored, becomes the active
                // settings object that unkeyed IRuntimeSettings requests return.
                RuntimeSettings = (IRuntimeSettings)((DynamicObjectTable)Application.Properties[PERSISTENT_PROPS])[RUNTIME_SETTINGS];

                // SNMP v1 is upgraded to v2c, and v2c then forces the Admin user type, so a saved
                // v1 login ends as v2c with Admin.
                if (RuntimeSettings.LoginSnmpVersion == GlobalConsts.SnmpMode.v1)
                {
                    RuntimeSettings.LoginSnmpVersion = GlobalConsts.SnmpMode.v2c;
                }
                if (RuntimeSettings.LoginSnmpVersion == GlobalConsts.SnmpMode.v2c)
                {
                    RuntimeSettings.UserType = GlobalConsts.eUserType.Admin;
                }

                // When the user name equals this literal, both user name and password are replaced
                // by their stored values.
                if (RuntimeSettings.SnmpUserName == "RwU89QxN")
                {
                    RuntimeSettings.SnmpUserName = RuntimeSettings.SnmpUserNameStored;
                    RuntimeSettings.SnmpPassword = RuntimeSettings.SnmpPasswordStored;
                }

                // A privacy mode of None becomes DES and an authentication mode of None becomes
                // MD5, so neither setting is left at None.
                if (RuntimeSettings.PrivacyMode == GlobalConsts.SnmpV3PrivacyMode.None)
                {
                    RuntimeSettings.PrivacyMode = GlobalConsts.SnmpV3PrivacyMode.DES;
                }

                if (RuntimeSettings.AuthenticationMode == GlobalConsts.AuthenticationMode.None)
                {
                    RuntimeSettings.AuthenticationMode = GlobalConsts.AuthenticationMode.MD5;
                }


            }
            // The field tool (022, WinTouch) shows beside the manager's shell when its preference
            // "show on startup" (ShowWinTouchAppOnStartup, on by default) is set: its window once the
            // controller (009) has initialised the application.
            if (RuntimeSettings.ShowWinTouchAppOnStartup == true)
            {
                // The hosting window is shown from the callback handed to Init rather than
                // directly.
                IoC.Get<IDataAccess>().FtaController.Init(() => IoC.Get<IWindowManager>().ShowWindow(new HostingWindowViewModel()));
            }
            // Runs after settings are in place, so anything started by the base startup sees the
            // normalized values.
            base.OnStartup(sender, e);
        }

        protected override void OnExit(object sender, EventArgs e)
        {
            try
            {
                // The log buffer is flushed before saving, so it is written even if saving fails.
                ErrorLogger.EmptyTheBuffer();
                var store = IsolatedStorageFile.GetStore(IsolatedStorageScope.User | IsolatedStorageScope.Assembly, null, null);
                // FileMode.Create truncates the file, so only the current table is kept; Store
                // then Save mirrors the two-step load in OnStartup.
                using (var stream = new IsolatedStorageFileStream(NMSMM_PROPS, FileMode.Create, store))
                {
                    ElementStateOperations.Store(PERSISTENT_PROPS, Application.Properties[PERSISTENT_PROPS]);
                    ElementStateOperations.Save(stream);
                }
            }
            catch (Exception)
            {
            }
            // Any failure while saving is ignored, and base shutdown still runs.
            base.OnExit(sender, e);
        }
    }
}
