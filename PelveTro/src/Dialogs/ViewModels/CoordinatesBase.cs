/*
 * Edits a device location in one of two text formats, decimal degrees or space-separated degrees,
 * minutes and seconds, plus azimuth and beamwidth for IBts devices. The setters keep the last
 * valid value in _currentLocation and cache the raw text in _latitudeErrors and _longitudeErrors.
 * The indexer checks that cached text, but only while OK is being handled. OnOkPressed validates
 * through IsErrorOnPage and then calls the subclass SetLocation. OnViewLoaded sets IsBusy, and
 * GeoInformationCallback clears it after copying the device's geo information through the same
 * setters.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Windows.Input;
using LogoFX.Infra;
using Telerik.Windows.Controls.Map;
using WmuxCommonCS;
using WmuxDALIntefaces;
using BraveRo.Dialogs.ViewModels;
using Caliburn.Micro;
using System.Windows;
using LogoFX.Async;

namespace PelveTro.Dialogs.ViewModels
{
    internal abstract class CoordinatesBase : Screen, IDataErrorInfo
    {
        #region Fields

        /// <summary>
        /// Read by Extended and GeoInformationCallback; an IBts device turns on the azimuth and
        /// beamwidth fields.
        /// </summary>
        protected IDevice _device;
        protected bool _isConfig;
        protected IRuntimeSettings _settings;
        protected bool _isBusy;
        protected Location _currentLocation;
        /// <summary>
        /// Holds the last text the user typed for latitude, even text the setter rejected, so a bad
        /// entry is still caught when OK is pressed while _currentLocation keeps the previous valid
        /// value.
        /// </summary>
        protected string _latitudeErrors;
        protected string _longitudeErrors;
        protected bool _isDegrees;
        protected string _azimuth;
        protected string _beamwidth;
        private bool _isErrorOnPage;
        protected bool _beginValidation;
        protected bool _okPressed;

        #endregion

        #region Properties

        public ICommand OkCommand
        {
            get { return ActionCommand.Do(OnOkPressed); }
        }

        public ICommand CancelCommand
        {
            get { return ActionCommand.Do(Cancel); }
        }

        /// <summary>
        /// In degree mode the text is "D M S.S" built from LocationDegrees; otherwise it is a
        /// decimal number with five places, so 32.1 reads "32.10000".
        /// </summary>
        public string Latitude
        {
            get
            {
                if (IsDegrees)
                {
                    var ld = new LocationDegrees(_currentLocation);
                    return String.Format("{0} {1} {2:00.0}", ld.Latitude.Degrees, ld.Latitude.Minutes, ld.Latitude.Seconds);
                }
                else
                    return String.Format("{0:0.00000}", _currentLocation.Latitude);
            }
            set
            {
                // Latitude is limited to 89 here and in the OK validation, not 90.
                if (IsLatLongValid(value, 89))
                {
                    if (IsDegrees)
                    {
                        // Degree text carries no sign, so the magnitude comes from the text and
                        // the previous sign is kept. For example, with a previous value of -10 and
                        // input "45 20 25.5", the result is 45 + 20/60 + 25.5/3600, about
                        // 45.34042, stored as -45.34042.
                        _currentLocation.Latitude = GetLocationFromDegrees(value) * (_currentLocation.Latitude < 0 ? -1 : 1);
                        // Update current cache to last user input 
                        _latitudeErrors = value;
                    }
                    else
                    {
                        _currentLocation.Latitude = Double.Parse(value);
                        // In decimal mode the cache is reset to the parsed number's own text, so
                        // "12.50" is cached as "12.5".
                        _latitudeErrors = _currentLocation.Latitude.ToString();
                    }
                    NotifyOfPropertyChange(() => Latitude);
                }
                else
                {
                    // Rejected text changes only the cache and raises no notification, so the
                    // location and the other bindings keep the last valid value.
                    _latitudeErrors = value;
                }
            }
        }

        public string Longitude
        {
            get
            {
                if (IsDegrees)
                {
                    var ld = new LocationDegrees(_currentLocation);
                    return String.Format("{0} {1} {2:00.0}", ld.Longitude.Degrees, ld.Longitude.Minutes, ld.Longitude.Seconds);
                }
                else
                    return String.Format("{0:0.00000}", _currentLocation.Longitude);
            }
            set
            {
                if (IsLatLongValid(value, 180))
                {
                    if (IsDegrees)
                    {
                        // The sign is kept from the previous longitude, just as for latitude;
                        // LongitudeEastDirection sets the sign.
                        _currentLocation.Longitude = GetLocationFromDegrees(value) * (_currentLocation.Longitude < 0 ? -1 : 1);
                        // Update current cache to last user input 
                        _longitudeErrors = value;
                    }
                    else
                    {
                        _currentLocation.Longitude = Double.Parse(value);
                        _longitudeErrors = _currentLocation.Longitude.ToString();
                    }
                    NotifyOfPropertyChange(() => Longitude);
                }
                else
                {
                    _longitudeErrors = value;
                }
            }
        }


        /// <summary>
        /// Switching format re-seeds both caches from the getters, so the cached text matches the
        /// new format. Without this, a decimal cache such as "32.10000" would fail with "Invalid
        /// format" when OK is checked in degree mode. The direction properties are notified only
        /// when entering degree mode.
        /// </summary>
        public bool IsDegrees
        {
            get { return _isDegrees; }
            set
            {
                _isDegrees = value;
                NotifyOfPropertyChange(() => IsDegrees);
                _latitudeErrors = Latitude;
                NotifyOfPropertyChange(() => Latitude);
                _longitudeErrors = Longitude;
                NotifyOfPropertyChange(() => Longitude);
                if (_isDegrees)
                {
                    NotifyOfPropertyChange(() => LatitudeNorthDirection);
                    NotifyOfPropertyChange(() => LongitudeEastDirection);
                }
            }
        }

        /// <summary>
        /// Zero counts as north. The setter flips the sign only when it disagrees with the
        /// requested direction, so setting the current direction again leaves the value unchanged.
        /// </summary>
        public bool LatitudeNorthDirection
        {
            get { return _currentLocation.Latitude >= 0; }
            set
            {
                if (value && _currentLocation.Latitude < 0
                    || !value && _currentLocation.Latitude >= 0)
                {
                    _currentLocation.Latitude *= -1;
                }
                NotifyOfPropertyChange(() => LatitudeNorthDirection);
            }
        }

        public bool LongitudeEastDirection
        {
            get { return _currentLocation.Longitude >= 0; }
            set
            {
                if (value && _currentLocation.Longitude < 0
                    || !value && _currentLocation.Longitude >= 0)
                {
                    _currentLocation.Longitude *= -1;
                }
                NotifyOfPropertyChange(() => LongitudeEastDirection);
            }
        }


        public string Azimuth
        {
            get { return _azimuth; }
            set
            {
                _azimuth = value;
                NotifyOfPropertyChange(() => Azimuth);
            }
        }

        public string Beamwidth
        {
            get { return _beamwidth; }
            set
            {
                _beamwidth = value;
                NotifyOfPropertyChange(() => Beamwidth);
            }
        }

        /// <summary>
        /// True only when the device is an IBts; this gates validation of azimuth and beamwidth.
        /// </summary>
        public bool Extended
        {
            get { return _device is IBts; }
        }

        public string DegreesFormatText
        {
            get { return "(Input template: XX XX XX(.X) = 45 20 25.5)"; }
        }

        #endregion

        /// <summary>
        /// Every case is guarded by _okPressed, so messages appear only during OnOkPressed. At
        /// other times, even with validation on, each field reads as valid. Latitude and longitude
        /// are checked from the cached text, not from the formatted location.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if (!ValidationEnabled)
                {
                    return String.Empty;
                }

                _isErrorOnPage = false; 
                string errorMsg = String.Empty;
                switch (columnName)
                {
                    case "Latitude":
                        if (_okPressed && !IsLatLongValid(_latitudeErrors, 89, out errorMsg))
                        {
                           _isErrorOnPage = true;
                        }
                        break;
                    case "Longitude":
                        if (_okPressed && !IsLatLongValid(_longitudeErrors, 180, out errorMsg))
                        {
                            _isErrorOnPage = true;
                        }
                        break;
                    case "Azimuth":
                        // Azimuth is accepted from 0 to 359 inclusive, and beamwidth from 0 to
                        // 360, so an azimuth of "359.5" fails while a beamwidth of "360" passes.
                        if (_okPressed && !IsAngleValid(Azimuth, 359, out errorMsg))
                        {
                            _isErrorOnPage = true;
                        }
                        break;
                    case "Beamwidth":
                        if (_okPressed && !IsAngleValid(Beamwidth, 360, out errorMsg))
                        {
                            _isErrorOnPage = true;
                        }
                        break;

                }
                if (_isErrorOnPage)
                {
                    Trace.WriteLine("" + "CoordinatesBase Says: " + errorMsg);
                }
                return errorMsg;
            }
        }

        public string Error
        {
            get { return String.Empty; }
        }

        #region Utility Functions

        /// <summary>
        /// Latitude and longitude count only when GPS is disabled, and azimuth and beamwidth only
        /// for IBts devices. The check stops at the first field with a message, in latitude,
        /// longitude, azimuth, beamwidth order.
        /// </summary>
        internal bool IsErrorOnPage
        {
            get
            {

                if (!IsGpsEnabled)
                {
                    if (!this["Latitude"].Equals(String.Empty))
                    {
                        return true;
                    }
                    if (!this["Longitude"].Equals(String.Empty))
                    {
                        return true;
                    }
                }
                if (Extended)
                {
                    if (!this["Azimuth"].Equals(String.Empty))
                    {
                        return true;
                    }
                    if (!this["Beamwidth"].Equals(String.Empty))
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        /// <summary>
        /// Turning validation on re-raises notifications only for the fields that IsErrorOnPage
        /// would check, so bound views re-query the indexer for those fields.
        /// </summary>
        internal bool ValidationEnabled
        {
            get { return _beginValidation; }
            set
            {
                _beginValidation = value;
                if (_beginValidation)
                {
                    if (!IsGpsEnabled)
                    {
                        NotifyOfPropertyChange(() => Latitude);
                        NotifyOfPropertyChange(() => Longitude);
                    }
                    if (Extended)
                    {
                        NotifyOfPropertyChange(() => Azimuth);
                        NotifyOfPropertyChange(() => Beamwidth);
                    }
                }
            }
        }

        #endregion

        public Action<string> ReturnValues { get; private set; }

        public bool IsBusy
        {
            get
            {
                return _isBusy;
            }
            set
            {
                _isBusy = value;
                NotifyOfPropertyChange(() => IsBusy);
            }
        }
        /// <summary>
        /// When true, latitude and longitude are excluded from validation and from the
        /// notifications raised by ValidationEnabled.
        /// </summary>
        public bool IsGpsEnabled { get; set; }

        protected CoordinatesBase(IDevice device, bool isConfig, Action<string> returnValues = null)
        {
            _device = device;
            _isConfig = isConfig;
            // Runtime settings are resolved from the IoC container each time a dialog is built.
            _settings = IoC.Get<IRuntimeSettings>();
            ReturnValues = returnValues;
        }

        protected abstract void SetLocation();

        /// <summary>
        /// _okPressed is set before validation so the indexer's guarded checks actually run. When
        /// SetLocation or TryClose throws, the exception is logged and the dialog stays open. The
        /// finally block clears _okPressed on every path.
        /// </summary>
        protected void OnOkPressed()
        {
            try
            {
                _okPressed = true;
                ValidationEnabled = true;
                if (IsErrorOnPage)
                {
                    _okPressed = false;
                    return;
                }
                SetLocation();
                TryClose();
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
            finally
            {
                _okPressed = false;
            }
        }

        protected void Cancel()
        {
            TryClose();
        }

        /// <summary>
        /// Expects exactly three space-separated numbers and throws on fewer parts or unparsable
        /// text, so callers run IsLatLongValid first. For example, "10 30 36" gives 10 + 0.5 + 0.01
        /// = 10.51.
        /// </summary>
        protected double GetLocationFromDegrees(string input)
        {
            string[] items = input.Split(' ');

            double degrees = Double.Parse(items[0]);
            double minutes = Double.Parse(items[1]);
            double seconds = Double.Parse(items[2]);

            return degrees + (minutes / 60) + (seconds / (60 * 60));
        }

        protected bool IsLatLongValid(string input, int range)
        {
            string errorMsg;
            return IsLatLongValid(input, range, out errorMsg);
        }

        /// <summary>
        /// Degree mode checks whole degrees in 0..range, minutes in 0..59 and seconds from 0 up to
        /// but not including 60 (fractional seconds allowed). Decimal mode checks -range..range. A null input throws in
        /// degree mode.
        /// </summary>
        protected bool IsLatLongValid(string input, int range, out string errorMsg)
        {
            errorMsg = "";
            if (IsDegrees)
            {
                // A doubled space produces an empty part and so more than three items, which is
                // reported as "Invalid format".
                string[] items = input.Split(' ');

                if (items.Length != 3)
                {
                    errorMsg = "Invalid format";
                    return false;
                }

                // Degrees and minutes must be whole numbers, so "45.5 0 0" fails. A negative value
                // is also rejected, because the sign comes from the direction properties.
                int degrees;
                if (!int.TryParse(items[0], out degrees))
                {
                    errorMsg = "Invalid input value";
                    return false;
                }
                if (degrees < 0 || degrees > range)
                {
                    errorMsg = "Invalid input value";
                    return false;
                }

                int minutes;
                if (!int.TryParse(items[1], out minutes))
                {
                    errorMsg = "Invalid input value";
                    return false;
                }
                if (minutes < 0 || minutes > 59)
                {
                    errorMsg = "Value not in range";
                    return false;
                }

                double seconds;
                if (!double.TryParse(items[2], out seconds))
                {
                    errorMsg = "Invalid input value";
                    return false;
                }
                if (seconds < 0 || seconds >= 60)
                {
                    errorMsg = "Value not in range";
                    return false;
                }
            }
            else
            {
                double loc;
                if (!Double.TryParse(input, out loc))
                {
                    errorMsg = "Invalid input value";
                    return false;
                }
                // In decimal mode the sign is part of the number, so for latitude -89.5 is out of
                // range while -89 passes.
                if (loc < -range || loc > range)
                {
                    errorMsg = "Value not in range";
                    return false;
                }
            }
            return true;
        }

        /// <summary>
        /// Accepts any number from 0 to range inclusive; both the parse failure and the range
        /// failure give the same message.
        /// </summary>
        protected bool IsAngleValid(string angle, int range, out string errorMsg)
        {
            errorMsg = "";
            double value;
            if (!double.TryParse(angle, out value))
            {
                errorMsg = "Invalid input value";
                return false;
            }
            if (value < 0 || value > range)
            {
                errorMsg = "Invalid input value";
                return false;
            }
            return true;
        }

        /// <summary>
        /// Starts in decimal mode, which also re-seeds the text caches, and shows the busy state
        /// until GeoInformationCallback runs.
        /// </summary>
        protected override void OnViewLoaded(object view)
        {
            DisplayName = "Coordinates";
            IsDegrees = false;
            IsBusy = true;
        }

        /// <summary>
        /// The busy state is cleared whether the response failed or succeeded. The values go
        /// through the public setters, so they are checked against the current format; in degree
        /// mode the decimal text fails that check and only the caches change.
        /// </summary>
        protected void GeoInformationCallback(LogoFX.Async.AsyncResponceEventArgs<IUIResponse> e)
        {
            if (e == null || e.Error != null)
            {
                Trace.WriteLine("ERROR: Callback received with an Error.");
            }
            else
            {
                if (_device.GeoInformation != null)
                {
                    Latitude = _device.GeoInformation.DeviceLatitude.ToString();
                    Longitude = _device.GeoInformation.DeviceLongitude.ToString();
                    if (_device is IBts)
                    {
                        // The stored azimuth and centre angle are divided by 10, so a stored 1255
                        // shows as "125.5".
                        Azimuth = (((IBtsGeoInformation)_device.GeoInformation).Azimuth / 10.0).ToString();
                        Beamwidth = (((IBtsGeoInformation)_device.GeoInformation).CenteralAngle / 10.0).ToString();
                    }
                }
            }
            IsBusy = false;
        }
    }
}
