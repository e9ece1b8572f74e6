/*
 * Drives the main map: it picks the map background (a Bing or OpenStreetMap tile provider, or a
 * single image) from runtime settings and exposes the center, zoom, drag mode and item collection
 * that the map binds to. The constructor keeps a cloned snapshot of the background settings and
 * subscribes to their change notifications. On each change it compares the live settings with the
 * snapshot and rebuilds the provider only when the kind, type or image path differs. It also
 * subscribes to the shared map service, so requests from elsewhere zoom onto a device or reset the
 * selected CPE devices. Dispose removes those subscriptions and disposes the presenter's device
 * view models.
 */
using System.IO;
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Data;
using LogoFX.ViewModels;
using BraveRo;
using PelveTro.Converters;
using WmuxDALIntefaces;
using Telerik.Windows.Controls.Map;
using WmuxDALCommon;
using WmuxCommonCS;
using LogoFX.Infra;
using PelveTro.Extensions;
using Action = System.Action;

namespace PelveTro.MainScreen.ViewModels
{
    /// <summary>
    /// Represent devices on the main map
    /// </summary>
    public class MapControlViewModel : Model, IHaveHelpId
    {
        /// <summary>
        /// Static, so one flag is shared by every instance; ShowHideDetails flips it and copies it
        /// to each item's map data.
        /// </summary>
        public static bool ShowDetails;
        /// <summary>
        /// ZoomInOnItem only ever raises the zoom to this level and never lowers it.
        /// </summary>
        private const int ITEM_ZOOM_LEVEL = 13;
        /// <summary>
        /// Published through MinZoomLayer and DetailedZoomLayer so the view can bind to fixed zoom
        /// thresholds.
        /// </summary>
        private const double MIN_ZOOM_LAYER = 3;
        private const double DETAILED_ZOOM_LAYER = 9;
        private Location _centerLocation; /// map Center - update map UI 
        private int _zoomLevel; /// map zoom Level - update map UI 
        private UIConsts.MapMouseDragModeOptions _dragMode; /// map DragMode - update map UI 
        private bool _isLoaded;
        private bool _showLegend = true;
        private MapProviderBase _mapProvider;
        private IRuntimeSettings _settings;
        private IMapBackgroundProvider _mapBgProvider;
        private SelectorPresenterViewModel _presenter;
        private IViewModelsCollection<IObjectViewModel> _items;
        /// <summary>
        /// Starts true; it is cleared by OnLoaded and by ZoomInOnItem.
        /// </summary>
        private bool _preformBestViewOnLoad = true;
        private bool _isContextMenuVisible = true;

        public MapControlViewModel(SelectorPresenterViewModel presenter)
        {
            _settings = IoC.Get<IRuntimeSettings>();
            _presenter = presenter;
            _items = _presenter.Children;

            // Sets a static factory, so every DeviceViewModel<IDevice> builds MapItemChild map
            // data; ShowHideDetails relies on this cast and skips items whose data is of another
            // type.
            DeviceViewModel<IDevice>.MapDataCreator = (a) => new MapItemChild(a);
            // This must be a clone, not the live object: MapBackgroundStorageChanged detects
            // changes by comparing this snapshot against _settings.MapBackgroundStorage. It is
            // assigned before InitializeMapProvider, which reads it.
            _mapBgProvider = _settings.MapBackgroundStorage.Clone();
            BindNotifier.NotifyOn<IRuntimeSettings>(_settings, "MapBackgroundStorage", MapBackgroundStorageChanged);
            InitializeMapProvider();

            var service = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>();
            service.LocateOnMapChanged += ZoomInOnItem;
            service.ResetDevicesRequired += ResetSelectedDevices;
            // Set only after both handlers are attached, so the service can treat the map as ready
            // to receive requests.
            service.MapViewReady = true;
        }

        #region Properties
        public ICommand ShowHideLegendCommand
        {
            // Each get builds a new command; the setter raises the change notification for the
            // bound legend.
            get { return ActionCommand.Do(() => ShowLegend = !_showLegend); }
        }

        public ICommand ShowHideDetailsCommand
        {
            get { return ActionCommand<ItemCollection>.Do(ShowHideDetails); }
        }

        public ICommand NavigateToLinkCommand
        {
            get { return ActionCommand<string>.Do((url) => Navigate(url)); }
        }

        /// <summary>
        /// Set <see cref="MapProviderBase"/> for <seealso cref="RadMap"/>
        /// </summary>
        public MapProviderBase MapProvider
        {
            get { return _mapProvider; }
            set
            {
                _mapProvider = value;
                // IsCommandBarEnabled and ShowMapCredit are computed from the provider type and
                // have no setter, so their notifications are raised here whenever the provider is
                // replaced.
                OnPropertyChanged(() => MapProvider);
                OnPropertyChanged(() => IsCommandBarEnabled);
                OnPropertyChanged(() => ShowMapCredit);
            }
        }

        public Location MapCenter
        {
            get { return _centerLocation; }
            set
            {
                _centerLocation = value;
                OnPropertyChanged(() => MapCenter);
            }
        }

        public int MapZoomLevel
        {
            get { return _zoomLevel; }
            set
            {
                _zoomLevel = value;
                OnPropertyChanged(() => MapZoomLevel);
            }
        }

        public double MinZoomLayer
        {
            get { return MIN_ZOOM_LAYER; }
        }

        public double DetailedZoomLayer
        {
            get { return DETAILED_ZOOM_LAYER; }
        }

        public bool IsLoaded
        {
            get { return _isLoaded; }
            private set
            {
                _isLoaded = value;
                OnPropertyChanged(() => IsLoaded);
            }
        }

        public UIConsts.MapMouseDragModeOptions DragMode
        {
            get { return _dragMode; }
            set
            {
                _dragMode = value;
                OnPropertyChanged(() => DragMode);
            }
        }

        public bool ShowLegend
        {
            get { return _showLegend; }
            set
            {
                _showLegend = value;
                OnPropertyChanged(() => ShowLegend);
            }
        }

        public bool PreformBestViewOnLoad
        {
            get { return _preformBestViewOnLoad; }
            set
            {
                _preformBestViewOnLoad = value;
                OnPropertyChanged(() => PreformBestViewOnLoad);
            }
        }

        public bool IsContextMenuVisible
        {
            get { return _isContextMenuVisible; }
            set
            {
                _isContextMenuVisible = value;
                OnPropertyChanged(() => IsContextMenuVisible);
            }
        }

        public bool IsCommandBarEnabled
        {
            // True only for a Bing provider; false for OpenStreetMap, image providers and null.
            get { return MapProvider is BingMapProvider; }
        }

        public bool ShowMapCredit
        {
            get { return MapProvider is OpenStreetMapProvider; }
        }

        public SelectorPresenterViewModel Presenter
        {
            get { return _presenter; }
        }

        public IViewModelsCollection<IObjectViewModel> Items
        {
            get { return _items; }
            set
            {
                _items = value;
                OnPropertyChanged(() => Items);
            }
        }
        #endregion

        #region Events

        public event EventHandler Refresh;

        /// <summary>
        /// Marks the map as loaded and clears the best-view flag, just as an explicit zoom does.
        /// </summary>
        public void OnLoaded()
        {
            IsLoaded = true;
            PreformBestViewOnLoad = false;
        }

        public void RefreshMap()
        {
            // Raised only when there are subscribers.
            if (Refresh != null)
                Refresh(this, EventArgs.Empty);
        }

        public void FreezeMap()
        {
            // Setting Items to null raises a change notification, so bound views lose their item
            // source until DefreezeMap points it back at the presenter's Children.
            Items = null;
        }

        public void DefreezeMap()
        {
            Items = Presenter.Children;
        }

        /// <summary>
        /// focus on a device as currently selected by the user from the entity manager
        /// </summary>
        /// <param name="device"></param>
        public void ZoomInOnItem(IDevice device)
        {
            // Reads the coordinates from device.GeoInformation, which must not be null.
            ZoomInOnItem(device.GeoInformation.DeviceLatitude, device.GeoInformation.DeviceLongitude);
        }

        public void ZoomInOnItem(double latitude, double longitude)
        {
            // Example: at zoom 8 the zoom becomes 13 and then the center moves; at zoom 15 the
            // zoom stays 15 and only the center moves.
            PreformBestViewOnLoad = false;
            if (MapZoomLevel < ITEM_ZOOM_LEVEL)
                MapZoomLevel = ITEM_ZOOM_LEVEL;

            MapCenter = new Location(latitude, longitude);
        }

        public void ResetSelectedDevices(bool canReset)
        {
            if (!canReset)
                return;

            // Collects the models of CpeViewModel children that are selected; no data layer call
            // is made when none are selected.
            var list = Presenter.Children.OfType<CpeViewModel>().Where(a => a.IsSelected).Select(a => a.Model).ToList();
            if (list.Count > 0)
                IoC.Get<IDataAccess>().DataLayer.ResetDevice(list, null);
        }

        #endregion

        #region Methods

        private void InitializeMapProvider()
        {
            // Only Bing providers are subscribed (see InitializeBingMapProvider), so the handler
            // is detached from the outgoing provider before it is replaced.
            if (MapProvider != null)
                MapProvider.MapSourceChanged -= ProviderOnMapSourceChanged;

            if (_mapBgProvider.IsMapProvider)
            {
                // If the type is neither Bing nor OpenStreetMap, MapProvider is left as it was.
                if (_mapBgProvider.MapProviderType == MapProviderType.BingMaps)
                    MapProvider = InitializeBingMapProvider();
                else if (_mapBgProvider.MapProviderType == MapProviderType.OpenStreetMaps)
                    MapProvider = InitializeOpenStreetMapsProvider();
            }
            else
            {
                Uri bkgUri;
                // File.Exists returns false for a missing, empty or null path, so each of those
                // cases goes straight to the built-in default image.
                if (File.Exists(_mapBgProvider.MapBackgroundPath))
                {
                    try
                    {
                        bkgUri = new Uri(_mapBgProvider.MapBackgroundPath, UriKind.RelativeOrAbsolute);
                    }
                    catch (Exception ex) // didn't succeed to use back ground image store it to log
                    {
                        //Default back ground resource image
                        bkgUri = UriGenerator.GetResourceUri<MapControlViewModel>(@"pack://application:,,,/BraveRo;component\Resources/Images/Images", "DefaultBackgroundImageMapView.jpg");
                        ErrorLogger.addToLog("Failed to create URI from background image", "InitializeMapProvider()" +
                                                                                  ex.Message, LogLevel.Error);
                    }
                }
                else
                    bkgUri = UriGenerator.GetResourceUri<MapControlViewModel>(@"pack://application:,,,/BraveRo;component\Resources/Images/Images", "DefaultBackgroundImageMapView.jpg");

                try
                {
                    // If building the image provider throws, the catch falls back to the default
                    // image, writes "Default Image" into the live settings path and logs the
                    // failure.
                    MapProvider = new UriImageProvider { Uri = bkgUri, GeoBoundsNW = new Location(85.0384, -179.7363), GeoBoundsSE = new Location(-84.9412, 179.3847) };
                }
                catch (Exception ex)
                {
                    bkgUri = UriGenerator.GetResourceUri<MapControlViewModel>(@"pack://application:,,,/BraveRo;component\Resources/Images/Images", "DefaultBackgroundImageMapView.jpg");
                    _settings.MapBackgroundStorage.MapBackgroundPath = "Default Image";
                    MapProvider = new UriImageProvider { Uri = bkgUri, GeoBoundsNW = new Location(85.0384, -179.7363), GeoBoundsSE = new Location(-84.9412, 179.3847) };
                    ErrorLogger.addToLog("Failed to use background image", "InitializeMapProvider()" +
                                                                              ex.Message, LogLevel.Error);
                }
            }
        }

        private BingMapProvider InitializeBingMapProvider()
        {
            // The starting mode comes from the stored default view option and the key from
            // GetBingMapKey; tile caching follows the stored cache setting at creation time.
            var bingMap = new BingMapProvider(GetMapMode(_settings.MapBackgroundStorage.DefaultMapMode), true, GetBingMapKey());
            bingMap.IsTileCachingEnabled = _settings.MapBackgroundStorage.CacheMapEnabled;
            bingMap.MapSourceChanged += ProviderOnMapSourceChanged;
            return bingMap;
        }

        private OpenStreetMapProvider InitializeOpenStreetMapsProvider()
        {
            return new OpenStreetMapProvider();
        }

        private void ProviderOnMapSourceChanged(object sender, MapSourceChangedEventArgs mapSourceChangedEventArgs)
        {
            // Only Bing providers report mode changes here. The user's chosen mode is written back
            // to settings, so the next Bing provider starts in that mode.
            var bingMapProvider = sender as BingMapProvider;
            if (bingMapProvider == null)
                return;

            switch (bingMapProvider.Mode)
            {
                case MapMode.Road:
                    _settings.MapBackgroundStorage.DefaultMapMode = GlobalConsts.MapDefaultViewOption.road;
                    break;
                case MapMode.Aerial:
                    _settings.MapBackgroundStorage.DefaultMapMode = GlobalConsts.MapDefaultViewOption.aerial;
                    break;
                case MapMode.Hybrid:
                    _settings.MapBackgroundStorage.DefaultMapMode = GlobalConsts.MapDefaultViewOption.hybrid;
                    break;
                default:
                    // A mode other than Road, Aerial or Hybrid throws.
                    throw new ArgumentOutOfRangeException();
            }
        }

        /// <summary>
        /// Maps the stored option to a Bing mode; any unknown option falls back to Aerial.
        /// </summary>
        internal MapMode GetMapMode(GlobalConsts.MapDefaultViewOption mode)
        {
            switch (mode)
            {
                case GlobalConsts.MapDefaultViewOption.road:
                    return MapMode.Road;
                case GlobalConsts.MapDefaultViewOption.aerial:
                    return MapMode.Aerial;
                case GlobalConsts.MapDefaultViewOption.hybrid:
                    return MapMode.Hybrid;
                default:
                    return MapMode.Aerial;
            }
        }

        private void MapBackgroundStorageChanged(object sender, object e)
        {
            // The checks below run in order and only the first one that matches acts, so one
            // notification applies at most one kind of change.
            if (Equals(_mapBgProvider, _settings.MapBackgroundStorage)) // no real change happened
                return;
            // Switching between tile provider and image copies the new kind, plus the type or path
            // that belongs to it, into the snapshot and then rebuilds.
            if (_mapBgProvider.IsMapProvider != _settings.MapBackgroundStorage.IsMapProvider) // kind of provider changed
            {
                _mapBgProvider.IsMapProvider = _settings.MapBackgroundStorage.IsMapProvider;
                if (_mapBgProvider.IsMapProvider)
                {
                    if(!_mapBgProvider.MapProviderType.Equals(_settings.MapBackgroundStorage.MapProviderType))
                        _mapBgProvider.MapProviderType = _settings.MapBackgroundStorage.MapProviderType;
                }
                else
                {
                    if (!_mapBgProvider.MapBackgroundPath.Equals(_settings.MapBackgroundStorage.MapBackgroundPath))
                        _mapBgProvider.MapBackgroundPath = _settings.MapBackgroundStorage.MapBackgroundPath;
                }
                InitializeMapProvider();
                return;
            }

            if (_settings.MapBackgroundStorage.IsMapProvider && _mapBgProvider.MapProviderType != _settings.MapBackgroundStorage.MapProviderType) // Provider type changed
            {
                _mapBgProvider.MapProviderType = _settings.MapBackgroundStorage.MapProviderType;
                InitializeMapProvider();
                return;
            }

            // Only the snapshot is updated here; the existing Bing provider keeps its caching mode
            // until the provider is rebuilt.
            if (_settings.MapBackgroundStorage.IsMapProvider && _mapBgProvider.CacheMapEnabled != _settings.MapBackgroundStorage.CacheMapEnabled) // Provider cache mode changed
            {
                _mapBgProvider.CacheMapEnabled = _settings.MapBackgroundStorage.CacheMapEnabled;
                return;
            }
            // A new image path triggers a rebuild only while an image provider is showing;
            // otherwise only the snapshot is updated.
            if (!_settings.MapBackgroundStorage.IsMapProvider && !_mapBgProvider.MapBackgroundPath.Equals(_settings.MapBackgroundStorage.MapBackgroundPath)) // Image link changed
            {
                _mapBgProvider.MapBackgroundPath = _settings.MapBackgroundStorage.MapBackgroundPath;
                if (MapProvider is UriImageProvider)
                    InitializeMapProvider();
            }
        }

        /// <summary>
        ///    Show Details
        /// </summary>
        /// <param name="items"></param>
        void ShowHideDetails(ItemCollection items)
        {
            // An empty or null collection leaves the shared flag untouched.
            if (items == null || items.Count == 0)
                return;

            // Example: if ShowDetails is false, it becomes true and every item whose map data is a
            // MapItemChild gets both its link-details and details flags set to true.
            ShowDetails = !ShowDetails;
            items.OfType<MapItemViewModelBase>().ForEach(a =>
            {
                var mapData = a.CorrespondChild.MapData as MapItemChild;
                if (mapData == null)
                    return;
                mapData.ShowLinkDetailsEnabled = ShowDetails;
                mapData.ShowDetailsEnabled = ShowDetails;
            });
        }

        void Navigate(string url)
        {
            // Hands the string unchanged to Process.Start.
            System.Diagnostics.Process.Start(new System.Diagnostics.ProcessStartInfo(url));
        }

        /// <summary>
        ///     Get Map Key From Registry
        /// </summary>
        /// <returns></returns>
        private string GetBingMapKey()
        {
            try
            {
                // Reads HKLM\SOFTWARE\<CompanyName>\<ManagerName with spaces removed>\BingMapKey.
                // OpenSubKey returns null for a missing key, and the chained call then throws into
                // the catch.
                var product =
                    Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", false).OpenSubKey(_settings.CompanyName,
                                                                                                   false).
                        OpenSubKey(_settings.ManagerName.Replace(" ", "").Trim(), false).GetValue("BingMapKey");
                // A missing or empty registry value falls back to the built-in key.
                return product == null || product.ToString().Equals(string.Empty)
                           ? WmuxCommonCS.GlobalResource.BingMapProviderKey
                           : product.ToString();
            }
            catch (Exception ex)
            {
                // Any failure, including a missing registry key, is logged and the built-in key is
                // returned.
                ErrorLogger.addToLog(ex.StackTrace,
                                            ex.Message);
                return WmuxCommonCS.GlobalResource.BingMapProviderKey;
            }
        }
        #endregion 

        #region IDisposable
        public void Dispose()
        {
            // Fetches the same singleton service as the constructor; these removals must match the
            // constructor's subscriptions.
            var service = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IMapService>();
            service.LocateOnMapChanged -= ZoomInOnItem;
            service.ResetDevicesRequired -= ResetSelectedDevices;

            // Stops the MapBackgroundStorage notifications, so MapBackgroundStorageChanged no
            // longer runs.
            BindNotifier.UnNotifyOn<IRuntimeSettings>(_settings, "MapBackgroundStorage");

            // Goes through Presenter.Children rather than Items, which is null while the map is
            // frozen.
            Presenter.Children.OfType<DeviceViewModel<IDevice>>().ForEach(a => a.Dispose());
        }
        #endregion

        #region IHaveHelpId Members

        public string HelpID
        {
            // Uses the full runtime type name as the help id.
            get { return GetType().ToString(); }
        }

        #endregion 
    }
}
