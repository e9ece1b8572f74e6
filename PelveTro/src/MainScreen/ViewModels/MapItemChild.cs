/*
 * Map-facing view model for one device that holds the device's own location and its base location.
 * Both are kept in sync with the device's geo information, one coordinate at a time on the UI
 * thread. The setters overwrite only latitude and longitude in the held fields. A lock/unlock
 * command toggles dragging, which is allowed only when the read-only state permits settings
 * changes and the GPS state is not NotConnected. SaveItemLocation writes rounded coordinates onto
 * the model, then pushes them to the base station and/or the device, or otherwise into the runtime
 * settings store. Dispose unhooks the geo handler and the IsAccessible notification once.
 */
namespace PelveTro.MainScreen.ViewModels
{
    #region Using Directives

    using System;
    using System.Linq;
    using System.Linq.Expressions;
    using System.Collections.Generic;
    using System.Windows.Input;
    using System.Windows.Threading;

    using Caliburn.Micro;
    using LogoFX.Async;
    using LogoFX.Data;
    using LogoFX.Infra;
    using Telerik.Windows.Controls.Map;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using BraveRo.Dialogs.ViewModels;

    #endregion

    /// <summary>
    /// Function                <br/>
    /// Serves as a ViewModel for MapItemChild
    /// </summary>
    public class MapItemChild : 
        DeviceViewModel<IDevice>, 
        IMapItemChild,
        IDisposable
    {
        #region Constants, Enums
        #endregion

        #region Members
        #region Private

        private Location _itemLocation;
        private Location _baseLocation;
        private bool _allowDrag;
        private bool _showDetailsEnabled = true;
        private bool _showLinkDetailsEnabled = true;
        private bool _isDisposed;
        /// <summary>
        /// Predicate over read-only flags. The constructor sets it to return true when none of the
        /// given flags are set in the model's ReadOnlyModeState. Being internal, it can be replaced
        /// by other code in the assembly.
        /// </summary>
        internal Func<eReadOnlyStates, bool> IsLockUnlockAvailable;
        #endregion
        #endregion
        #region Properties
        /// <summary>
        /// Gets or sets item's location on map
        /// </summary>
        public Location ItemLocation
        {
            get
            {
                return _itemLocation;
            }
            set
            {
                // Only latitude and longitude are copied into the held location; the value itself
                // is not stored.
                _itemLocation.Latitude = value.Latitude;
                _itemLocation.Longitude = value.Longitude;
                OnPropertyChanged(() => ItemLocation);
            }
        }

        /// <summary>
        /// Gets or sets Base station location on map
        /// </summary>
        public Location BaseLocation
        {
            get
            {
                return _baseLocation;
            }
            set
            {
                _baseLocation.Latitude = value.Latitude;
                _baseLocation.Longitude = value.Longitude;
                OnPropertyChanged(() => BaseLocation);
            }
        }

        public bool AllowDrag
        {
            get
            {
                return _allowDrag;
            }
            set
            {
                _allowDrag = value;
                OnPropertyChanged(() => AllowDrag);
            }
        }

        public ICommandsService CommandsService
        {
            get
            {
                return m_commandsService;
            }
            set
            {
                m_commandsService = value;
            }
        }

        public IList<ICommandItem> MapItemCommands
        {
            get
            {
                // Reads through the commands service, so CommandsService must be set before this
                // list is bound.
                return m_commandsService.CommandsList;
            }
        }

        public ICommand LockUnlockCommand
        {
            get
            {                
                // Can-execute is re-queried when the model reports an IsAccessible change.
                // Executing the command flips AllowDrag.
                return ActionCommand.When(CanLockUnlock)
                    .Do(() => AllowDrag = !AllowDrag)
                    .RequeryOnPropertyChanged(Model, "IsAccessible");
            }
        }

        private bool CanLockUnlock()
        {            
            // For example, when ReadOnlyModeState contains the Settings flag, the bitwise AND is
            // non-zero, so locking is unavailable whatever the GPS state.
            bool ispossible = IsLockUnlockAvailable(eReadOnlyStates.Settings) &&
                              Model.GeoInformation.GpsState != GpsStates.NotConnected;
            // If dragging is on but no longer possible, it is switched off here as a side effect
            // of the can-execute check. This check never turns dragging on.
            if (ispossible != AllowDrag && AllowDrag)
            {
                AllowDrag = ispossible;
            }
            return ispossible;
        }

        public bool ShowDetailsEnabled 
        {
            get
            {
                return _showDetailsEnabled;
            }
            set
            {
                _showDetailsEnabled = value;                
                OnPropertyChanged(() => ShowDetailsEnabled);
            }
        }
        
        public bool ShowLinkDetailsEnabled
        {
            get
            {
                return _showLinkDetailsEnabled;
            }
            set
            {
                _showLinkDetailsEnabled = value;
                OnPropertyChanged(() => ShowLinkDetailsEnabled);
            }
        }

        #endregion

        #region Constructors
        /// <summary>
        /// Initializes a new instance of the <see cref="MapItemChild"/> class.
        /// </summary>
        /// <param name="device">The device.</param>
        public MapItemChild(IDevice device) 
            : base(device)
        {
            // Locations are seeded from the device once; later changes arrive through the
            // PropertyChanged subscription below.
            _itemLocation = new Location(device.GeoInformation.DeviceLatitude, device.GeoInformation.DeviceLongitude);
            _baseLocation = new Location(device.GeoInformation.BaseLatitude, device.GeoInformation.BaseLongitude);
            device.GeoInformation.PropertyChanged += DeviceGeoInformationPropertyChanged;
            // The predicate reads Model on each call rather than capturing the constructor
            // argument.
            IsLockUnlockAvailable =
                a =>
                ((Model.ReadOnlyModeState & a) == 0);
        }

        /// <summary>
        /// Handles the PropertyChanged event of the device GeoInformation.
        /// </summary>
        /// <param name="sender">The source of the event.</param>
        /// <param name="e">The <see cref="System.ComponentModel.PropertyChangedEventArgs"/> instance containing the event data.</param>
        private void DeviceGeoInformationPropertyChanged(object sender, System.ComponentModel.PropertyChangedEventArgs e)
        {
            // Events from a sender that is not IGeoInformation are ignored.
            var geoInformation = sender as IGeoInformation;
            if (geoInformation == null)
            {
                return;
            }
            // Each case updates one coordinate on the UI thread and re-announces the whole
            // location. Other property names are ignored.
            Dispatch.OnUiThread(() =>
                {
                    switch (e.PropertyName)
                    {
                        case "DeviceLatitude":
                            _itemLocation.Latitude = geoInformation.DeviceLatitude;
                            OnPropertyChanged(() => ItemLocation);
                            break;
                        case "DeviceLongitude":
                            _itemLocation.Longitude = geoInformation.DeviceLongitude;
                            OnPropertyChanged(() => ItemLocation);
                            break;
                        case "BaseLatitude":
                            _baseLocation.Latitude = geoInformation.BaseLatitude;
                            OnPropertyChanged(() => BaseLocation);
                            break;
                        case "BaseLongitude":
                            _baseLocation.Longitude = geoInformation.BaseLongitude;
                            OnPropertyChanged(() => BaseLocation);
                            break;
                    }                                                           
                    return;
                });
        }

        #endregion

        #region Methods
        #region Internal
        internal void SaveItemLocation()
        {
            bool locationCopied = false;
            // Without a sector and base station nothing is saved, not even onto the model.
            if (IoC.Get<IDataAccess>().Sector == null || IoC.Get<IDataAccess>().Sector.Bts == null)
            {
                return;
            }

            var bts = IoC.Get<IDataAccess>().Sector.Bts;

            // Coordinates are rounded to five decimals before they are stored; for example,
            // 32.1234567 becomes 32.12346.
            Model.GeoInformation.DeviceLatitude = Math.Round(_itemLocation.Latitude, 5);
            Model.GeoInformation.DeviceLongitude = Math.Round(_itemLocation.Longitude, 5);

			// Only base station models also take the base location.
			if (Model is IBts)
			{
				Model.GeoInformation.BaseLatitude = Math.Round(_baseLocation.Latitude, 5);
				Model.GeoInformation.BaseLongitude = Math.Round(_baseLocation.Longitude, 5);

			}

            // Invariant culture keeps '.' as the decimal separator, so the pair reads like
            // "32.12346,34.98765".
            var ltgtCordinates = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0},{1}", Model.GeoInformation.DeviceLatitude, Model.GeoInformation.DeviceLongitude);

            //CPE location update
            if (Model is ICpeRemote && bts.Support.GeoInformationSupported && CheckLinkState((ICpeRemote)Model))
            {
				// A remote CPE's location goes into the base station's attribute, keyed by CPE id.
				// This happens only when the station supports geo information and the link state
				// passes CheckLinkState.
				bts.SetAttributeData(MibAttributes.CpeGeoLocationInBts, ltgtCordinates, ((ICpe)Model).CpeId);
				bts.SetDataRequest(0);
				locationCopied = true;
            }

            //device support and have a useful IP
            if (Model.IsAccessible && Model.Support.GeoInformationSupported)
            {
                // An accessible device that supports geo information also receives the coordinates
                // directly, so both paths can run in one save.
                Model.SetAttributeData(MibAttributes.GeoLocation, ltgtCordinates);
                Model.SetDataRequest();
                locationCopied = true;
            }

            // Fallback when neither device was updated: the position is kept in the runtime
            // settings store.
            if (!locationCopied)
            {
                var deviceStorageKey = new GeoInformationStorageKey { Name = Model.Name, Serial = Model.Product.SerialNumber };

                string geoDataStorageKey = string.Empty;
                // The base station's serial number is tried as the store key before its IP
                // address.
                if (m_settings.GeoInformationDataStorage.ContainsKey(bts.Product.SerialNumber))
                {
                    geoDataStorageKey = bts.Product.SerialNumber;
                }
                else if (m_settings.GeoInformationDataStorage.ContainsKey(bts.IpParams.IPAddress))
                {
                    geoDataStorageKey = bts.IpParams.IPAddress;
                }

                // Only an existing entry matching the device name and serial is replaced; a device
                // not already in the store is not added.
                if (m_settings.GeoInformationDataStorage.ContainsKey(geoDataStorageKey) &&
                    m_settings.GeoInformationDataStorage[geoDataStorageKey].Any(item => deviceStorageKey.IsKeyTheSame(item.Key)))
                {
                    var currentItem = m_settings.GeoInformationDataStorage[geoDataStorageKey].First(item => deviceStorageKey.IsKeyTheSame(item.Key));
                    m_settings.GeoInformationDataStorage[geoDataStorageKey][currentItem.Key] = Model.GeoInformation;
                }
            }
        }

        #endregion

        #region Private        
        /// <summary>
        /// With dynamic bandwidth allocation, the link must be none of FailedRf, RestaringRf or
        /// Shutdown. Without it, only FailedRf and RestaringRf block the update.
        /// </summary>
        private bool CheckLinkState(ICpeRemote cpe)
        {
            //CPE link must not be dropped
            return IoC.Get<IDataAccess>().Sector.Bts.Support.DynamicBandwidthAllocation
                       ? cpe.LinkState != BLConsts.eCpeStates.FailedRf && cpe.LinkState != BLConsts.eCpeStates.RestaringRf &&
                         !(cpe.LinkState == BLConsts.eCpeStates.Shutdown)
                       : cpe.LinkState != BLConsts.eCpeStates.FailedRf && !(cpe.LinkState == BLConsts.eCpeStates.RestaringRf);                
                
        }
        #endregion
        #region Public

        public override void Dispose()
        {
            // The guard makes repeated Dispose calls do nothing.
            if (_isDisposed)
            {
                return;
            }
            // Unsubscribes only when the geo information is of type Model, since PropertyChanged
            // is reached through that cast.
            if (Model != null && Model.GeoInformation is Model)
            {
                ((Model)Model.GeoInformation).PropertyChanged -= DeviceGeoInformationPropertyChanged;
            }
            // Removes the notification on the model's IsAccessible property before base disposal.
            BindNotifier.UnNotifyOn(Model, "IsAccessible");
            _isDisposed = true;
            base.Dispose();
        }
        #endregion
        #endregion
    }
}
