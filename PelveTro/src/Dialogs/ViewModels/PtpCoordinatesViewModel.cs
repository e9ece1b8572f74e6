/*
 * Edits a device's coordinates and, in extended mode, its azimuth and beamwidth, then writes them
 * to the device. When the view loads, the current location is requested from the device, and the
 * base class's GeoInformationCallback handles the reply. SetLocation, called by the base class,
 * compares the edited values with the cached geo information. It writes only what changed: first
 * the cache, then the device attributes, then a data request that sends them. For a CPE whose link
 * is up, the same location is also pushed to the BTS under the CPE's id.
 */
using System.Windows;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("CoordinatesView")]
    internal class PtpCoordinatesViewModel : CoordinatesBase
    {
        #region [ Members ]

        /// <summary>
        /// Taken from the PTP data layer at construction. The BTS receives a CPE's location, and
        /// _cpe receives a BTS's base coordinates.
        /// </summary>
        private IBtsPtp _bts;
        private ICpePtp _cpe;

        #endregion

        #region [ CTor ]

        public PtpCoordinatesViewModel(IDevice device, bool isConfig)
            : base(device, isConfig)
        {
            _bts = IoC.Get<IDataAccess>().PtpDataLayer.Bts;
            _cpe = IoC.Get<IDataAccess>().PtpDataLayer.Cpe;
        }

        #endregion

        #region [ Methods ]

        protected override void SetLocation()
        {
            //  set the location - change from decimal degrees to what the device expects
            double lat = _currentLocation.Latitude;
            double lon = _currentLocation.Longitude;
            // Invariant culture keeps '.' as the decimal separator, so the comma between the two
            // values is never ambiguous. For example, lat 32.1234567 and lon 34.8 give
            // "32.12346,34.80000".
            string latLon = string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:0.00000},{1:0.00000}", lat, lon);

            // With GPS enabled, the device supplies its own position, so manual coordinates are
            // not written. The extended parameters below are still handled.
            if (!IsGpsEnabled)
            {
                // Exact double comparison, so any change in the edited value counts and triggers a
                // write.
                if (!_device.GeoInformation.DeviceLatitude.Equals(lat) ||
                    !_device.GeoInformation.DeviceLongitude.Equals(lon))
                {
                    _device.GeoInformation.DeviceLatitude = lat;
                    _device.GeoInformation.DeviceLongitude = lon;

                    // A BTS's own position is also the base position that CPEs refer to, so the
                    // base coordinates are updated both on the BTS and in the CPE data layer's
                    // cache.
                    if (_device is IBts)
                    {
                        _device.GeoInformation.BaseLatitude = lat;
                        _device.GeoInformation.BaseLongitude = lon;
                        _cpe.GeoInformation.BaseLatitude = lat;
                        _cpe.GeoInformation.BaseLongitude = lon;
                    }

                    _device.SetAttributeData(MibAttributes.GeoLocation, latLon);
                    // Setting the attribute only stages it; this request sends it to the device.
                    _device.SetDataRequest(BLConsts.eMPBLInterrupts.LOCATION_CHANGE_REQUEST); //- new data request

                    // The CPE's location is forwarded to the BTS only when the BTS can be reached
                    // and the link is past the beacon and acquisition stages and not logging out.
                    if (_device is ICpe && _bts.IsAccessible)
                        if (CheckLinkState((ICpe)_device))
                        {
                            _bts.SetAttributeData(MibAttributes.CpeGeoLocationInBts, latLon,
                                                           ((ICpe)_device).CpeId);
                            _bts.SetDataRequest(BLConsts.eMPBLInterrupts.CPE_LOCATION_CHANGE_REQUEST);
                        }
                }
            }

            if (Extended)
            {
                // set HBS extended location params (Azimuth and Beamwidth)
                var btsGeo = _device.GeoInformation as IBtsGeoInformation;
                if (btsGeo != null)
                {
                    // Device values are in tenths of a degree. For example, azimuth 12.36 becomes
                    // 123.6 and is rounded to 124.
                    var azimuthDec = (int)System.Math.Round(System.Convert.ToDouble(Azimuth) * 10);
                    var beamWidthDec = (int)System.Math.Round(System.Convert.ToDouble(Beamwidth) * 10);

                    // Only a change in either value is written, and both attributes are then sent
                    // together with one request.
                    if (btsGeo.Azimuth != azimuthDec ||
                        btsGeo.CenteralAngle != beamWidthDec)
                    {
                        btsGeo.Azimuth = azimuthDec;
                        btsGeo.CenteralAngle = beamWidthDec;

                        _device.SetAttributeData(MibAttributes.HbsAzimuth, azimuthDec);
                        _device.SetAttributeData(MibAttributes.HbsBeamwidth, beamWidthDec);
                        _device.SetDataRequest(BLConsts.eMPBLInterrupts.LOCATION_CHANGE_REQUEST);
                    }
                }
            }
        }

        /// <summary>
        /// Returns true unless the link is in BeaconEst, AcqEst or LogoutPending.
        /// </summary>
        private bool CheckLinkState(ICpe cpe)
        {
            return cpe.LinkState != BLConsts.eCpeStates.BeaconEst &&
                   cpe.LinkState != BLConsts.eCpeStates.AcqEst &&
                   cpe.LinkState != BLConsts.eCpeStates.LogoutPending;
        }

        protected override void OnViewLoaded(object view)
        {
            base.OnViewLoaded(view);
            // Loads the current location; GeoInformationCallback fills the edited values from the
            // reply.
            _device.GetDataRequest(BLConsts.eMPBLInterrupts.LOCATION_CHANGE_REQUEST, GeoInformationCallback);
        }
        #endregion
    }
}
