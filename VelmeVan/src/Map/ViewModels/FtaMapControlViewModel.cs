/*
 * Holds the state behind a map view. This covers zoom, centre, tile provider, working orders shown
 * as map objects, a notification banner and which of two views, survey or installer, is active.
 * ReadOrder rebuilds a site-walk list and a commissioning list from the controller's working
 * orders and shows one of them according to the working mode. The switch commands swap MapObjects
 * between the two lists and pass the shown list to MapSearch. Refresh and BestViewOnNewItems are
 * raised for the view, but only after OnLoaded has set IsLoaded. The constructor subscribes to map
 * notifications from the screen manager, and CleanUp unsubscribes.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Device.Location;
using System.Linq;
using System.Windows.Input;

using Caliburn.Micro;
using LogoFX.Core;
using LogoFX.Infra;
using LogoFX.ViewModels;

using Telerik.Windows.Controls.Map;

using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Fta.Data;
using WmuxDALIntefaces.Interfaces.Fta;

namespace VelmeVan.Map.ViewModels
{
    public class FtaMapControlViewModel : ObjectViewModel
    {
        #region Events

        /// <summary>
        /// Raised by RefreshMap, and only when a handler is attached and the view is loaded.
        /// </summary>
        public event EventHandler Refresh;
        /// <summary>
        /// Raised by InvokeBestViewOnNewItems under the same conditions as Refresh.
        /// </summary>
        public event EventHandler BestViewOnNewItems;

        #endregion Events

        #region Fields
        /// <summary>
        /// ZoomInOnItem raises the zoom to this level when no explicit zoom is given.
        /// </summary>
        private const int ITEM_ZOOM_LEVEL = 15;
		private const double MIN_ZOOM_LAYER = 3;
		private const double DETAILED_ZOOM_LAYER = 9;

        private readonly IFtaProcessController _controller;
        private readonly WmuxDALIntefaces.SiteSurveyor.ISiteSurveyor _siteSurveyor;
        private readonly IRuntimeSettings _settings;
        private MapProviderBase _mapProvider;
        private int _zoomLevel;
        private Location _centerLocation;
        private bool _isLoaded;
        private bool _preformBestViewOnLoad;

        /// <summary>
        /// MapObjects refers to one of these two lists directly rather than to a copy.
        /// </summary>
        private readonly List<FtaMapObjectViewModel> _siteWalkWorkingOrders;
        private readonly List<FtaMapObjectViewModel> _commissioningWorkingOrders;
        private List<FtaMapObjectViewModel> _mapObjects;
        private bool _isCommandBarEnabled;
        private string _notificationMessage;
        private bool _isNotificationActive;
        private readonly IFtaScreenManager _screenManager;
        private NavigationItems _currentNavigationItem;
        private bool _isAnyObjectsToDisplay;

        #endregion Fields

        #region Properties

        public IFtaSharedDataService SharedData { get; private set; }

        public NavigationItems CurrentNavigationItem
        {
            get { return _currentNavigationItem; }
            set
            {
                _currentNavigationItem = value;
                NotifyOfPropertyChange(() => CurrentNavigationItem);
                // IsLocateUserOnMapEnabled has no backing field, so it is re-announced here and
                // the view reads the GPS position again.
                NotifyOfPropertyChange(() => IsLocateUserOnMapEnabled);
            }
        }

        public List<FtaMapObjectViewModel> MapObjects
        {
            get { return _mapObjects; }
            private set
            {
                _mapObjects = value;
                NotifyOfPropertyChange(() => MapObjects);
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

        public Location MapCenter
        {
            get { return _centerLocation; }
            set
            {
                _centerLocation = value;
                OnPropertyChanged(() => MapCenter);
            }
        }

        public bool IsLoaded
        {
            get { return _isLoaded; }
            set
            {
                _isLoaded = value;
                NotifyOfPropertyChange(() => IsLoaded);
            }
        }

        public MapProviderBase MapProvider
        {
            get { return _mapProvider; }
            set
            {
                _mapProvider = value;
                OnPropertyChanged(() => MapProvider);
            }
        }

        public bool IsCommandBarEnabled
        {
            get { return _isCommandBarEnabled; }
            set
            {
                _isCommandBarEnabled = value;
                NotifyOfPropertyChange(() => IsCommandBarEnabled);
            }

        }

        public string NotificationMessage
        {
            get { return _notificationMessage; }
            set
            {
                _notificationMessage = value;
                NotifyOfPropertyChange(() => NotificationMessage);
                // An empty message hides the banner, and any other text shows it; OnLoaded and
                // CloseNotificationCommand set it to empty.
                IsNotificationActive = !_notificationMessage.Equals(string.Empty);
            }
        }

        public bool IsNotificationActive
        {
            get { return _isNotificationActive; }
           set
           {
               _isNotificationActive = value;
               NotifyOfPropertyChange(() => IsNotificationActive);
           }
        }

        public bool IsLocateUserOnMapEnabled
        {
            get
            {
                var currentLocation = IoC.Get<IServiceLocator>()
                    .ServiceFactory<ISingletoneServiceFactory>().Service<IFtaGpsLocationService>()
                    .GetCurrentGeoLocation();
                // The int casts truncate, so a position within one degree of zero on both axes
                // counts as no fix; for example, (0.4, 0.7) gives false.
                return ((int)currentLocation.Longitude) != 0 || ((int)currentLocation.Latitude) != 0;
            }
        }

        public bool IsAnyObjectsToDisplay
        {
            get { return _isAnyObjectsToDisplay; }
            set
            {
                _isAnyObjectsToDisplay = value;
                NotifyOfPropertyChange(() => IsAnyObjectsToDisplay);
            }
        }

        public ICommand LocateUserOnMapCommand
        {
            get
            {
				// Each read of these command properties builds a new command object.
				return ActionCommand.Do(ZoomOnCurrentLocation);
            }
        }

		public ICommand BestViewOnItemsCommand
        {
            get
            {
				return ActionCommand.Do(InvokeBestViewOnNewItems);
            }
        }

        public ICommand SwitchToSurveyViewCommand
        {
            get
            {
				return ActionCommand.Do(SwitchToSurveyView);
            }
        }

        public ICommand SwitchToInstallViewCommand
        {
            get
            {
				return ActionCommand.Do(SwitchToInstallView);
            }
        }

        public ICommand NavigateToLinkCommand
        {
            get
            {
				return ActionCommand<string>.Do(Navigate);
            }
        }

        public ICommand CloseNotificationCommand
        {
            get
            {
				return ActionCommand.Do(() => { NotificationMessage = string.Empty; });
            }
        }

        #endregion Properties

        #region .Ctors

        public FtaMapControlViewModel()
        {
            _settings = IoC.Get<IRuntimeSettings>();
            SharedData = IoC.Get<IFtaSharedDataService>();
            _controller = IoC.Get<IDataAccess>().FtaController;
            _screenManager = IoC.Get<IFtaSharedDataService>().ScreenManager;
            IsCommandBarEnabled = true;

            // Without a data layer, _siteSurveyor stays null.
            if (IoC.Get<IDataAccess>().DataLayer != null)
            {
                _siteSurveyor = IoC.Get<IDataAccess>().DataLayer.SiteSurveyor;
            }

            // MapSearch must exist before any view switch or ReadOrder, because both call
            // MapSearch.SetItems.
            MapSearch = new FtaMapSearchViewModel(this);
            _siteWalkWorkingOrders = new List<FtaMapObjectViewModel>();
            _commissioningWorkingOrders = new List<FtaMapObjectViewModel>();
            MapZoomLevel = 18;
            InitializeMapProvider();
            // The view starts as Survey, so SwitchToSurveyView does nothing until the installer
            // view has been shown.
            CurrentNavigationItem = NavigationItems.Survey;
            AddEvents();
        }

        #endregion .Ctors

		#region Private Methods
		/// <summary>
		///     Invokes when user want to start install mode (Activate mode).
		/// </summary>
		private void InstallerViewAcivationRequest()
		{
			// With no working orders loaded, the request is ignored and the current view stays.
			if (_controller.WorkingOrders == null)
			{
				return;
			}
			MapObjects = _commissioningWorkingOrders;
			CurrentNavigationItem = NavigationItems.Installer;
			MapSearch.SetItems(MapObjects);
			IsAnyObjectsToDisplay = MapObjects.Any();
			RefreshMap();
			// Best view is requested only when there is something to frame.
			if (IsAnyObjectsToDisplay)
			{
				InvokeBestViewOnNewItems();
			}
		}

		/// <summary>
		///     Invokes when user want to start survey mode (Deactivate mode).
		/// </summary>
		private void SurveyorViewAcivationRequest()
		{
			if (_controller.WorkingOrders == null)
			{
				return;
			}
			MapObjects = _siteWalkWorkingOrders;
			CurrentNavigationItem = NavigationItems.Survey;
			MapSearch.SetItems(MapObjects);
			IsAnyObjectsToDisplay = MapObjects.Any();
			RefreshMap();
			if (IsAnyObjectsToDisplay)
			{
				InvokeBestViewOnNewItems();
			}
		}
		#endregion Private Methods

		#region Public Methods

        public void OnLoaded()
        {
            // Only the first call has an effect; later calls return here.
            if (IsLoaded)
            {
                return;
            }
            NotificationMessage = string.Empty;
            IsLoaded = true;
            // IsLoaded is set first because InvokeBestViewOnNewItems drops requests made before
            // the view loads.
            InvokeBestViewOnNewItems();
            PreformBestViewOnLoad = false;
        }
        
        private void ShowNotificationRequest(string notification)
        {
            NotificationMessage = notification;
        }

        public void RefreshMap()
        {
            // Before loading, refresh requests are dropped, not queued.
            if (Refresh != null && IsLoaded)
            {
                Refresh(this, EventArgs.Empty);
            }
        }

        public void InvokeBestViewOnNewItems()
        {
            if (BestViewOnNewItems != null && IsLoaded)
            {
                BestViewOnNewItems(this, EventArgs.Empty);
            }
        }

        public void ZoomOnCurrentLocation()
        {
            var currentLocation = IoC.Get<IServiceLocator>()
                .ServiceFactory<ISingletoneServiceFactory>().Service<IFtaGpsLocationService>()
                .GetCurrentGeoLocation();
            
            // Zoom level 0 means keep the current zoom, raised to at least ITEM_ZOOM_LEVEL.
            ZoomInOnItem(currentLocation, 0);
        }

        public void ZoomInOnItem(GeoCoordinate coordinate, int zoomLevel = 0)
        {
            PreformBestViewOnLoad = false;
            // Examples: zoomLevel 18 sets 18; with zoomLevel 0, a current zoom of 10 becomes 15
            // and a current zoom of 17 stays 17.
            if (zoomLevel != 0)
            {
                MapZoomLevel = zoomLevel;
            }
            else if (MapZoomLevel < ITEM_ZOOM_LEVEL)
            {
                MapZoomLevel = ITEM_ZOOM_LEVEL;
            }
            // Location takes latitude before longitude, the reverse of the x/y order used
            // elsewhere.
            MapCenter = new Location(coordinate.Latitude, coordinate.Longitude);
            RefreshMap();
        }

        public bool PreformBestViewOnLoad
        {
            get { return _preformBestViewOnLoad; }
            set
            {
                _preformBestViewOnLoad = value;
                NotifyOfPropertyChange(() => PreformBestViewOnLoad);
            }
        }
        
        public FtaMapSearchViewModel MapSearch
        {
            get; set;
        }

        #endregion

        #region Map bage methods

        private void InitializeMapProvider()
        {
            // The tile provider reads tiles from the offline path held in shared data.
            MapProvider = new Provider.FileSystemProvider(SharedData.OfflineTilesPath);
        }

        private OpenStreetMapProvider InitializeOpenStreetMapsProvider()
        {
            return new OpenStreetMapProvider { IsTileCachingEnabled = true };
        }

        private void SwitchToSurveyView()
        {
            // Switching to the view that is already shown does nothing.
            if (_currentNavigationItem == NavigationItems.Survey)
            {
                return;
            }
            SurveyorViewAcivationRequest();
        }

        private void SwitchToInstallView()
        {
            if (_currentNavigationItem == NavigationItems.Installer)
            {
                return;
            }
            InstallerViewAcivationRequest();
        }

        #endregion Map bage methods

        internal void ReadOrder()
        {
            // MapObjects and the current order are cleared before the lists are refilled, and
            // MapObjects is then assigned again, so a property change is raised with the rebuilt
            // list. This method needs the controller's WorkingOrders to be set.
            MapObjects = null;
            SharedData.CurrentOrder = null;
            _siteWalkWorkingOrders.Clear();
            foreach (var order in _controller.WorkingOrders.SiteWalkWorkingOrders)
            {
                _siteWalkWorkingOrders.Add(new FtaMapObjectViewModel(order));
            }
            _commissioningWorkingOrders.Clear();
            foreach (var order in _controller.WorkingOrders.CommissioningWorkingOrders)
            {
                _commissioningWorkingOrders.Add(new FtaMapObjectViewModel(order));
            }

			switch (SharedData.FtaWorkingMode)
			{
				case FtaModes.SiteWalk:
					MapObjects = _siteWalkWorkingOrders;
					break;
				case FtaModes.Commissioning:
					MapObjects = _commissioningWorkingOrders;
					break;
				// In Both mode the site-walk list is preferred when it has items. The navigation
				// item is set to match, so the switch commands treat the shown list's view as
				// current. In the single modes the navigation item is left as it was.
				case FtaModes.Both:
					if (_siteWalkWorkingOrders.Any())
					{
						MapObjects = _siteWalkWorkingOrders;
						CurrentNavigationItem = NavigationItems.Survey;
					}
					else
					{
						MapObjects = _commissioningWorkingOrders;
						CurrentNavigationItem = NavigationItems.Installer;
					}
					break;
				// Any other mode leaves MapObjects null, so IsAnyObjectsToDisplay becomes false.
				default:
					break;
			}

            IsAnyObjectsToDisplay = MapObjects != null && MapObjects.Any();
            MapSearch.SetItems(MapObjects);

            // If the view is not loaded yet, OnLoaded performs the best view later.
            if (IsLoaded)
            {
                RefreshMap();
                InvokeBestViewOnNewItems();
            }
        }

        #region Private Methods

        private void Navigate(string url)
        {
			// The URL is opened through the system's default handler in a separate process.
			Process.Start(new ProcessStartInfo(url));
        }

        #endregion

        #region Evenst

        private void AddEvents()
        {
            _screenManager.OnShowNotificationOnMap += ShowNotificationRequest;
        }

        private void RemoveEvents()
        {
            _screenManager.OnShowNotificationOnMap -= ShowNotificationRequest;
        }

        #endregion

        internal void CleanUp()
        {
            // Unsubscribing here releases this view model from the screen manager's notification
            // event.
            RemoveEvents();
            MapObjects = null;
            SharedData.CurrentOrder = null;
        }
    }
}
