/*
 * Keeps one service instance per interface name, created from a creator table the first time
 * Service<T> asks for it and disposed when removed. Lookup uses typeof(T).Name, and any failure
 * while creating or casting is logged and turned into a null result. The other classes are event
 * relays: their methods raise events, and Dispose drops every subscriber by nulling those events.
 * ProgressReporterService also keeps a keyed table of reporter-callback pairs, so it can unhook
 * each handler it attached.
 */
using System;
using System.Collections.Generic;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.Interfaces.Fta;
using WmuxDALIntefaces.SiteSurveyor;

namespace PelveTro.Extensions
{
    /// <summary>
    /// ISingletoneServiceFactory of the manager (handed out once by 004's ServiceLocator): one shared
    /// instance per service interface, keyed by its simple name, made on first request. A service with
    /// no creator (IApiHelper: tools only) gives null, and the error is logged.
    /// </summary>
    public class SingletoneServiceFactory : ISingletoneServiceFactory
    {
        /// <summary>
        /// Keyed by simple type name, so two interfaces with the same Name in different namespaces
        /// would share one slot.
        /// </summary>
        private readonly Dictionary<string, ISingletoneService> _services = new Dictionary<string, ISingletoneService>();
        /// <summary>
        /// Two entries return a property read from an IoC-resolved object rather than constructing
        /// a new instance.
        /// </summary>
        private readonly Dictionary<string, Func<ISingletoneService>> _creator = new Dictionary<string, Func<ISingletoneService>>
        {
            { typeof(ISoftwareUpgradeProvider).Name, () => IoC.Get<IDataAccess>().SwuProvider },
            { typeof(IChartService).Name, () => IoC.Get<ISpectrumStandAloneProvider>().ChartService },
            { typeof(ISiteSurveyService).Name, () => new WmuxBusinessLogic.SiteSurveyService() },
            { typeof(IFtpLoggerService).Name, () => new FtpLoggerService() },
            { typeof(IFtaGpsLocationService).Name, () => new VelmeVan.Common.FtaGpsLocationService() },
            { typeof(IConfigurationPagesService).Name, () => new ConfigurationPagesService() },
            { typeof(IGridColumnsVisibilityService).Name, () => new GridColumnsVisibilityService() },
            { typeof(IMapService).Name, () => new MapService() },
            { typeof(IProgressReporterService).Name, () => new ProgressReporterService() },
            { typeof(ITilesDownloadHelper).Name, () => new WmuxDALImpl.Fta.TilesDownloadHelper() },
        };

        public T Service<T>() where T : class, ISingletoneService
        {
            string key = typeof(T).Name;
            try
            {
                // A creator that returns null stores null under the key, so later calls return
                // null without running the creator again.
                if (!_services.ContainsKey(key))
                {
                    // A type with no creator entry throws KeyNotFoundException here, which the
                    // catch turns into null and a log entry on every call.
                    _services[key] = _creator[key]();
                }
                // A stored object that is not a T throws InvalidCastException, which is handled
                // the same way.
                return (T)_services[key];
            }
            catch (Exception x)
            {
                ErrorLogger.addToLog(x.Message, x.StackTrace);
                return null;
            }
        }

        public void RemoveService<T>() where T : ISingletoneService
        {
            string key = typeof(T).Name;
            // Removing a service that was never created does nothing. After a removal, the next
            // Service<T> call builds a fresh instance.
            if (_services.ContainsKey(key))
            {
                // Dispose runs before Remove, so if Dispose throws, the entry stays cached.
                _services[key].Dispose();
                _services.Remove(key);
            }
        }

        public void RemoveAllServices()
        {
            foreach (var service in _services.Values)
            {
                service.Dispose();
            }
            // The cache is cleared only after every service has been disposed.
            _services.Clear();
        }
    }

    /// <summary>Shared state of the configuration pages (mobility type changes, channel reset).</summary>
    public class ConfigurationPagesService : IConfigurationPagesService
    {
        public bool IsResetAllowableChannelsDone { get; set; }
        public IPageDataHelper PageDataHelper { get; set; }
        public event Action<BLConsts.MobilityTypes> OnMobilityTypeChanged;
        public event Action OnMobilityRegistrationFinished;

        /// <summary>
        /// Only the flag is reset; PageDataHelper keeps its value.
        /// </summary>
        public void ResetSetConditions() { IsResetAllowableChannelsDone = false; }
        public void MobilityTypeChanged(BLConsts.MobilityTypes type) { OnMobilityTypeChanged?.Invoke(type); }
        public void MobilityRegistrationFinished() { OnMobilityRegistrationFinished?.Invoke(); }
        /// <summary>
        /// Drops subscribers but leaves IsResetAllowableChannelsDone and PageDataHelper as they
        /// are.
        /// </summary>
        public void Dispose() { OnMobilityTypeChanged = null; OnMobilityRegistrationFinished = null; }
    }

    /// <summary>Passes the column selection screen's opening and closing to the grids.</summary>
    public class GridColumnsVisibilityService : IGridColumnsVisibilityService
    {
        public event Action<Action<List<IGridColumn>>, bool> OnColumnsSelectionScreenOpened;
        public event Action<List<IGridColumn>, bool> OnColumnsSelectionScreenClosed;

        /// <summary>
        /// With no subscriber, the callback is never passed on and so never runs.
        /// </summary>
        public void ColumnsSelectionScreenOpened(Action<List<IGridColumn>> callbackAction, bool fromGrid) { OnColumnsSelectionScreenOpened?.Invoke(callbackAction, fromGrid); }
        public void ColumnsSelectionScreenClosed(List<IGridColumn> selectedColumns, bool fromGrid) { OnColumnsSelectionScreenClosed?.Invoke(selectedColumns, fromGrid); }
        public void Dispose() { OnColumnsSelectionScreenOpened = null; OnColumnsSelectionScreenClosed = null; }
    }

    /// <summary>Passes "locate on map", "show the map" and "reset the selected devices" to the map.</summary>
    public class MapService : IMapService
    {
        public event Action<double, double> LocateOnMapChanged;
        public event Action<bool> MapViewEnableChanged;
        public event Action<bool> ResetDevicesRequired;

        public bool MapViewReady { get; set; }
        public void LocateOnMap(double latitude, double longitude) { LocateOnMapChanged?.Invoke(latitude, longitude); }
        public void EnableMapView() { MapViewEnableChanged?.Invoke(true); }
        /// <summary>
        /// Always raises the event with true.
        /// </summary>
        public void ResetSelectedDevices() { ResetDevicesRequired?.Invoke(true); }
        public void Dispose() { LocateOnMapChanged = null; MapViewEnableChanged = null; ResetDevicesRequired = null; }
    }

    /// <summary>Joins a progress reporter's value changes to a callback, under a key.</summary>
    public class ProgressReporterService : IProgressReporterService
    {
        private readonly Dictionary<string, Tuple<IProgressReporter, Action<double>>> _reporters = new Dictionary<string, Tuple<IProgressReporter, Action<double>>>();

        public void Register(string key, IProgressReporter progressReporter, Action<double> updateCallback)
        {
            // Unhooks any callback already registered under this key, so re-registering replaces
            // the old handler instead of leaving it attached to its reporter.
            Deregister(key);
            progressReporter.ProgressValueChanged += updateCallback;
            _reporters[key] = Tuple.Create(progressReporter, updateCallback);
        }

        public void Deregister(string key)
        {
            Tuple<IProgressReporter, Action<double>> entry;
            // A null key or an unknown key is ignored.
            if (key != null && _reporters.TryGetValue(key, out entry))
            {
                entry.Item1.ProgressValueChanged -= entry.Item2;
                _reporters.Remove(key);
            }
        }

        public void Dispose()
        {
            // The keys are copied first because Deregister removes entries, and changing the
            // dictionary while enumerating it would throw.
            foreach (var key in new List<string>(_reporters.Keys)) Deregister(key);
        }
    }
}
