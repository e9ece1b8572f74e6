/*
 * Edits a device's geographic position, and in extended mode its azimuth and beamwidth, then
 * writes the changes to one of three places: to the device itself, to the sector's IBts on behalf
 * of an ICpeRemote, or into entries already held in `_settings.GeoInformationDataStorage`. When
 * the view loads, current values are read back from the same three places in the same order of
 * preference. `SetLocation` works with state from `CoordinatesBase`: `_device`, `_settings`,
 * `_currentLocation` and the edited text properties. Device writes always set attribute data first
 * and then issue the matching data request.
 */
using System.Linq;
using Caliburn.Micro;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class CoordinatesViewModel : CoordinatesBase
    {
        /// <summary>
        /// Set only when the device is an ICpeRemote or an IBts; for any other device it stays
        /// null, which the null checks in `OnViewLoaded` and `SetLocation` rely on.
        /// </summary>
        private IBts _bts;
        public CoordinatesViewModel(IDevice device, bool isConfig, System.Action<string> returnValues = null)
            : base(device, isConfig, returnValues)
        {
            if (_device is ICpeRemote || _device is IBts)
                _bts = IoC.Get<IDataAccess>().Sector.Bts;
        }

        /// <summary>
        /// The coordinates are formatted with the invariant culture, to five decimals and joined by
        /// a comma. For example, 32.1234567 and 34.5 give "32.12346,34.50000".
        /// </summary>
        protected override void SetLocation()
        {
            var latitude = _currentLocation.Latitude;
            var longitude = _currentLocation.Longitude;
            string newLocation = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.00000},{1:0.00000}", latitude, longitude);

            // Coordinates are written only when GPS is off and at least one value differs exactly
            // from the one held in the device's GeoInformation, so an unchanged position sends
            // nothing.
            if (!IsGpsEnabled && 
                (!_device.GeoInformation.DeviceLatitude.Equals(latitude) ||
                 !_device.GeoInformation.DeviceLongitude.Equals(longitude)))
            {
                // Ends up true only when the device cannot take geo data itself and the IBts path
                // below does not take it either; only then is the storage entry updated.
                var isGeoDataSavedInStorage = false;
                _device.GeoInformation.DeviceLatitude = latitude;
                _device.GeoInformation.DeviceLongitude = longitude;

                // For an IBts, its own position is also the base position of every CPE in the
                // sector, so each CPE's base coordinates are overwritten too.
                if (_device is IBts)
                {
                    _device.GeoInformation.BaseLatitude = latitude;
                    _device.GeoInformation.BaseLongitude = longitude;
                    IoC.Get<IDataAccess>().Sector.Cpes.Apply(cpe =>
                    {
                        cpe.GeoInformation.BaseLatitude = latitude;
                        cpe.GeoInformation.BaseLongitude = longitude;
                    });
                }

                if (_device.Support.GeoInformationSupported)
                {
                    _device.SetAttributeData(MibAttributes.GeoLocation, newLocation);
                    _device.SetDataRequest(BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage, null);
                }
                else
                {
                    isGeoDataSavedInStorage = true;
                }

                // For an ICpeRemote whose link state passes `CheckLinkState`, the IBts stores the
                // position keyed by `CpeId`, so no storage update is needed and the flag is
                // cleared.
                if (_device is ICpeRemote && _bts.Support.GeoInformationSupported && CheckLinkState((ICpeRemote)_device))
                {
                    _bts.SetAttributeData(MibAttributes.CpeGeoLocationInBts, newLocation, ((ICpeRemote)_device).CpeId);
                    _bts.SetDataRequest(BLConsts.eMPBLInterrupts.CpeGeographicalCoordinatesMessageInBts, null);
                    isGeoDataSavedInStorage = false;
                }

                // Storage is keyed by the IBts serial number; each value is a collection of pairs,
                // and this name/serial key is matched against them with `IsKeyTheSame`.
                var deviceStorageKey = new GeoInformationStorageKey { Name = _device.Name, Serial = _device.Product.SerialNumber };

                // Only an existing matching entry is updated; when none is found, nothing is added
                // and the new position is kept only in memory.
                if (isGeoDataSavedInStorage && _bts != null && _settings.GeoInformationDataStorage.ContainsKey(_bts.Product.SerialNumber) &&
                    _settings.GeoInformationDataStorage[_bts.Product.SerialNumber].Any(item => deviceStorageKey.IsKeyTheSame(item.Key)))
                {
                    var dataStorage = _settings.GeoInformationDataStorage[_bts.Product.SerialNumber].First(item => deviceStorageKey.IsKeyTheSame(item.Key)).Value;
                    dataStorage.DeviceLatitude = latitude;
                    dataStorage.DeviceLongitude = longitude;
                    if (_device is IBts)
                    {
                        dataStorage.BaseLatitude = latitude;
                        dataStorage.BaseLongitude = longitude;
                    }
                }
            }

            // Azimuth and beamwidth text are converted to integers in tenths of a degree with the
            // default to-even rounding. For example, "123.45" becomes 1234.5, which rounds to
            // 1234.
            if (Extended)
            {
                var btsGeoInformation = _device.GeoInformation as IBtsGeoInformation;
                if (btsGeoInformation != null)
                {
                    var newAzimuth = (int)System.Math.Round(System.Convert.ToDouble(Azimuth) * 10);
                    var newBeamwidth = (int)System.Math.Round(System.Convert.ToDouble(Beamwidth) * 10);
                    if (btsGeoInformation.Azimuth != newAzimuth || btsGeoInformation.CenteralAngle != newBeamwidth)
                    {
                        btsGeoInformation.Azimuth = newAzimuth;
                        btsGeoInformation.CenteralAngle = newBeamwidth;
                        if (_device.Support.GeoInformationSupported)
                        {
                            _device.SetAttributeData(MibAttributes.HbsAzimuth, newAzimuth);
                            _device.SetAttributeData(MibAttributes.HbsBeamwidth, newBeamwidth);
                            _device.SetDataRequest(BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage, null);
                        }
                        else
                        {
                            // When the device cannot take these attributes, the stored entry under
                            // the IBts serial is updated instead; its value must be an
                            // IBtsGeoInformation for the cast to succeed.
                            var btsStorageKey = new GeoInformationStorageKey { Name = _device.Name, Serial = _device.Product.SerialNumber };

                            if (_settings.GeoInformationDataStorage.ContainsKey(_bts.Product.SerialNumber) &&
                                _settings.GeoInformationDataStorage[_bts.Product.SerialNumber].Any(item => btsStorageKey.IsKeyTheSame(item.Key)))
                            {
                                var dataStorage = (IBtsGeoInformation)_settings.GeoInformationDataStorage[_bts.Product.SerialNumber].First(item => btsStorageKey.IsKeyTheSame(item.Key)).Value;
                                dataStorage.Azimuth = newAzimuth;
                                dataStorage.CenteralAngle = newBeamwidth;
                            }
                        }
                    }
                }
            }
            // Runs whether or not anything changed, so the caller always receives the formatted
            // location for an ICpeRemote when the IBts supports geo information.
            if (_device is ICpeRemote && _bts.Support.GeoInformationSupported && ReturnValues != null)
                ReturnValues(newLocation);
        }

        /// <summary>
        /// Returns false when the link state is Cnaf or ConnectedToMobility. When the IBts uses
        /// dynamic bandwidth allocation, Registered is also rejected.
        /// </summary>
        private bool CheckLinkState(ICpeRemote cpe)
        {
            if (_bts.Support.DynamicBandwidthAllocation)
            {
                return (cpe.LinkState != BLConsts.eCpeStates.Cnaf &&
                        cpe.LinkState != BLConsts.eCpeStates.ConnectedToMobility &&
                        !(cpe.LinkState == BLConsts.eCpeStates.Registered));
            }
            return (cpe.LinkState != BLConsts.eCpeStates.Cnaf && !(cpe.LinkState == BLConsts.eCpeStates.ConnectedToMobility));
        }

        /// <summary>
        /// Picks the source in order: the device itself, then the IBts for the CPE when the link is
        /// neither Cnaf nor ConnectedToMobility, otherwise stored settings. Without an IBts, no
        /// source is used.
        /// </summary>
        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);

            if (_device.Support.GeoInformationSupported)
            {
                _device.GetDataRequest(BLConsts.eMPBLInterrupts.GeographicalCoordinatesMessage, GeoInformationCallback);
            }
            else if (_bts != null
                && _bts.Support.GeoInformationSupported
                && ((ICpeRemote)_device).LinkState != BLConsts.eCpeStates.Cnaf
                && ((ICpeRemote)_device).LinkState != BLConsts.eCpeStates.ConnectedToMobility)
            {
                _bts.GetDataRequest(BLConsts.eMPBLInterrupts.CpeGeographicalCoordinatesMessageInBts, GeoInformationCallback, ((ICpeRemote)_device).CpeId);
            }
            else if (_bts != null)
            {
                CoordinatesFromStorage();
            }
        }

        /// <summary>
        /// Looks up the storage entry under the IBts serial number first and falls back to its IP
        /// address. The entry's value is then matched by device name and serial.
        /// </summary>
        private void CoordinatesFromStorage()
        {
            var deviceStorageKey = new GeoInformationStorageKey { Name = _device.Name, Serial = _device.Product.SerialNumber };
            var deviceId = string.Empty;

            if (_settings.GeoInformationDataStorage.ContainsKey(_bts.Product.SerialNumber))
            {
                deviceId = _bts.Product.SerialNumber;
            }
            else if (_settings.GeoInformationDataStorage.ContainsKey(_bts.IpParams.IPAddress))
            {
                deviceId = _bts.IpParams.IPAddress;
            }

            if (_settings.GeoInformationDataStorage.ContainsKey(deviceId) &&
                    _settings.GeoInformationDataStorage[deviceId].Any(item => deviceStorageKey.IsKeyTheSame(item.Key)))
            {
                var dataStorage = _settings.GeoInformationDataStorage[deviceId].First(item => deviceStorageKey.IsKeyTheSame(item.Key)).Value;
                // These values are converted with the current culture, whereas `SetLocation`
                // writes coordinates with the invariant culture.
                Latitude = dataStorage.DeviceLatitude.ToString();
                Longitude = dataStorage.DeviceLongitude.ToString();

                if (_device is IBts)
                {
                    var dataExtendedStorage = dataStorage as IBtsGeoInformation;
                    if (dataExtendedStorage != null)
                    {
                        // Stored values are in tenths of a degree, so a stored 1234 shows as
                        // 123.4.
                        Azimuth = (dataExtendedStorage.Azimuth / 10.0).ToString();
                        Beamwidth = (dataExtendedStorage.CenteralAngle / 10.0).ToString();
                    }
                }
            }
            // Busy is cleared whether or not a matching entry was found.
            IsBusy = false;
        }
    }
}
