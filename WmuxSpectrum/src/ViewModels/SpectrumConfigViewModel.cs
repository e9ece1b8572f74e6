/*
 * View model for a spectrum scan configuration screen that holds the scan frequency window, the
 * card frequency limits and a timeout. When the communication layer reports new configuration
 * parameters, it fills these values, and the TimeOut, MinFreq and MaxFreq setters write each value
 * straight through to the data provider. Validation messages stay empty until a validation request
 * arrives from the communication layer. From then on, the IDataErrorInfo indexer reports errors
 * per field, and IsErrorOnPage sets the provider's overall validity flag. Text box handlers filter
 * keystrokes and clamp the maximum frequency as the user types.
 */
using System;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Input;
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace WmuxSpectrum.ViewModels
{
    public class SpectrumConfigViewModel: Screen, IDataErrorInfo, IHaveHelpId
    {
        #region constants
        private const int DEFAULT_TIMEOUT = 120;
        private const int MAX_TIME_OUT = 3600;
        private const int MIN_TIME_OUT = 60;
        /// <summary>
        /// RESOLUTION and MAX_NUMBER_OF_CHANNELS together limit MaxFreq while typing to MinFreq +
        /// 100*5 - 5 = MinFreq + 495, which matches the 495 used when parameters arrive and stays
        /// below the 500 span rejected by validation.
        /// </summary>
        private const int RESOLUTION = 5;
        private const int MAX_NUMBER_OF_CHANNELS = 100;

        private const string SCANNING_RANGE_ERROR = "Scanning range should be up to {0} MHz";
        private const string FREQUENCY_RANGE_ERROR = "Frequency range is from {0} to {1}";
        private const string MIN_MORE_THAN_MAX_ERROR = "Minimum frequency should be less than maximum frequency";
        private const string TIMEOUT_RANGE_ERROR = "Range is {0} - {1} sec";
        private const string VALUE_CANNOT_BE_ZERO = "Value can not be \"0\"";
        #endregion constants

        private int _timeOut;
        private int _minFreq;
        private int _maxFreq;
        private int _minCardFreq;
        private int _maxCardFreq;
        /// <summary>
        /// Gates the error indexer; it starts false so no messages show before the first validation
        /// request, and no shown code sets it back to false.
        /// </summary>
        private bool _isValidationEnabled;

        public ISpectrumDataProvider DataProvider { get; private set; }

        #region ctor

        public SpectrumConfigViewModel(ISpectrumDataProvider dataProvider)
        {
            DataProvider = dataProvider;
            DataProvider.Communication.ConfigParamsUpdated += CommunicationOnConfigParamsUpdated;
            DataProvider.Communication.OnUserInputValidationRequested += CommunicationOnOnUserInputValidationRequested;
            DataProvider.EntireSectorChecked = true;
        }

        /// <summary>
        /// Enabling validation first raises change notifications so bound fields show their
        /// messages; the overall result is then stored on the provider.
        /// </summary>
        private void CommunicationOnOnUserInputValidationRequested()
        {
            IsValidationEnabled = true;
            DataProvider.IsSpectrumConfigValid = !IsErrorOnPage();
        }

        #endregion ctor

        #region properties
        public int TimeOut
        {
            get { return _timeOut; }
            set
            {
                _timeOut = value;
                NotifyOfPropertyChange(() => TimeOut);
                DataProvider.SpectrumTimeOut = _timeOut;
            }
        }
        
        
        public int MinFreq
        {
            get { return _minFreq; }
            set
            {
                _minFreq = value;
                NotifyOfPropertyChange(() => MinFreq);
                // MaxFreq's error depends on MinFreq (min above max, 500 span), so its binding is
                // told to re-query the indexer too.
                NotifyOfPropertyChange(() => MaxFreq); //validation purposes
                DataProvider.MinFrequency = _minFreq;
            }
        }

        
        public int MaxFreq
        {
            get { return _maxFreq; }
            set
            {
                _maxFreq = value;
                NotifyOfPropertyChange(() => MaxFreq);
                NotifyOfPropertyChange(() => MinFreq);
                DataProvider.MaxFrequency = _maxFreq;
            }
        }


        public int MinCardFreq
        {
            get { return _minCardFreq; }
            set
            {
                _minCardFreq = value;
                NotifyOfPropertyChange(() => MinCardFreq);
            }
        }


        public int MaxCardFreq
        {
            get { return _maxCardFreq; }
            set
            {
                _maxCardFreq = value;
                NotifyOfPropertyChange(() => MaxCardFreq);
            }
        }

        /// <summary>
        /// The setter raises notifications for the three validated fields so their bindings
        /// re-query the indexer and show or clear messages at once.
        /// </summary>
        public bool IsValidationEnabled
        {
            get { return _isValidationEnabled; }
            set 
            { 
                _isValidationEnabled = value; 
                NotifyOfPropertyChange(() => TimeOut);
                NotifyOfPropertyChange(() => MinFreq);
                NotifyOfPropertyChange(() => MaxFreq);
            }
        }
        #endregion properties

        #region methods
        /// <summary>
        /// Typed text that does not parse as an int is swallowed, e.g. "a" or a lone "-" is never
        /// inserted.
        /// </summary>
        public void PreviewTextInputHandler(TextCompositionEventArgs e)
        {
            int value;
            if (string.IsNullOrEmpty(e.Text) || !int.TryParse(e.Text, out value))
            {
                e.Handled = true; // Don't accept non-numerics or empty values
            }
        }

        public void TextChangedHandler(TextChangedEventArgs e)
        {
            int value;
            var textBox = e.Source as TextBox;
            // A zero card minimum means configuration parameters have not arrived yet, so no
            // clamping is done.
            if (textBox == null || _minCardFreq == 0 || !int.TryParse(textBox.Text, out value))
            {
                return; // Don't accept non-numerics or empty values
            }

            var name = textBox.Name;
            if(name == "MaxFreq")
            {
                // Example: MinFreq 400, typed 1000 gives tempValue min(1000, 895) = 895, then the
                // text becomes min(MaxCardFreq, 895); zero or negative values are left as typed.
                var tempValue = Math.Min(value, _minFreq + MAX_NUMBER_OF_CHANNELS*RESOLUTION - RESOLUTION);
                textBox.Text = value <= 0 ? value.ToString() : Math.Min(_maxCardFreq, tempValue).ToString(); 
            }
        }

        /// <summary>
        /// Applies the same rules as the indexer but ignores _isValidationEnabled and returns true
        /// at the first failing rule; e.g. MinFreq 400 with MaxFreq 900 fails the span rule, while
        /// 895 passes.
        /// </summary>
        private bool IsErrorOnPage()
        {
            if (MinFreq == 0 || MaxFreq == 0)
            {
                return true;
            }

            if (MinFreq < MinCardFreq || MinFreq > MaxCardFreq)
            {
                return true;
            }
            
            if (MaxFreq < MinCardFreq || MaxFreq > MaxCardFreq)
            {
                return true;
            }
            
            if (MinFreq > MaxFreq)
            {
                return true;
            }

            if (TimeOut < MIN_TIME_OUT || TimeOut > MAX_TIME_OUT)
            {
                return true;
            }

            if (MaxFreq >= MinFreq + 500)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// MinFreq is set before MaxFreq because the default MaxFreq is derived from it. Example:
        /// MinBandFreq 400 and MaxBandFreq 1000 give 1000 &gt;= 900, so MaxFreq = 895; with
        /// MaxBandFreq 700, MaxFreq = 700.
        /// </summary>
        private void CommunicationOnConfigParamsUpdated(SpectrumRange spectrumRange)
        {
            DataProvider.MinBandFrequency = MinFreq = spectrumRange.MinBandFreq; //min band freq in system (hard-coded limitation)
            DataProvider.MaxBandFrequency = spectrumRange.MaxBandFreq; //max band freq in system (hard-coded limitation)

            if (spectrumRange.MaxBandFreq >= (MinFreq + 500)) //if system max frequency is bigger than min freq + 500 then limit the range to 495 MHz above min
            {
                MaxFreq = MinFreq + 495;
            }
            else
            {
                MaxFreq = spectrumRange.MaxBandFreq;
            }

            MinCardFreq = spectrumRange.MinCardFreq;
            MaxCardFreq = spectrumRange.MaxCardFreq;
            // A timeout of 0 on the provider falls back to 120; setting TimeOut also writes the
            // chosen value back to the provider.
            TimeOut = DataProvider.SpectrumTimeOut == 0 ? DEFAULT_TIMEOUT : DataProvider.SpectrumTimeOut;
        }

        /// <summary>
        /// Detaches the configuration update handler, skipping the step when the provider or its
        /// communication object is null.
        /// </summary>
        public void Dispose()
        {
            if (DataProvider != null && DataProvider.Communication != null)
            {
                DataProvider.Communication.ConfigParamsUpdated -= CommunicationOnConfigParamsUpdated;
            }
        }
        #endregion methods

        #region Implementation of IDataErrorInfo
        /// <summary>
        /// Always empty; all messages come from the per-property indexer.
        /// </summary>
        public string Error
        {
            get { return string.Empty; }
        }

        /// <summary>
        /// Maps a bound property name to its error message, or to an empty string when the value is
        /// valid, validation is not yet enabled or the name is not one of the three checked fields.
        /// Within each case only the first failing rule is reported.
        /// </summary>
        public string this[string columnName]
        {
            get
            {
                if(!_isValidationEnabled)
                {
                    return string.Empty;
                }
                
                var errorMessage = string.Empty;
                switch (columnName)
                {
                    case "MinFreq":
                        if (_minFreq == 0)
                        {
                            errorMessage = VALUE_CANNOT_BE_ZERO;
                        }
                        else if (_minFreq < _minCardFreq || _minFreq > _maxCardFreq)
                        {
                            errorMessage = string.Format(FREQUENCY_RANGE_ERROR, MinCardFreq, MaxCardFreq);
                        }
                        else if (_minFreq > _maxFreq)
                        {
                            errorMessage = MIN_MORE_THAN_MAX_ERROR;
                        }
                        break;

                    case "MaxFreq":
                        if (_maxFreq == 0)
                        {
                            errorMessage = VALUE_CANNOT_BE_ZERO;
                        }
                        else if (_maxFreq < _minCardFreq || _maxFreq > _maxCardFreq)
                        {
                            errorMessage = string.Format(FREQUENCY_RANGE_ERROR, MinCardFreq, MaxCardFreq);
                        }
                        else if (_minFreq > _maxFreq)
                        {
                            errorMessage = MIN_MORE_THAN_MAX_ERROR;
                        }
                          else if (MinFreq >= MinCardFreq && MinFreq <= MaxCardFreq && MaxFreq >= (MinFreq + 500))//for saving app state in the middle of process  
                        {
                             errorMessage = string.Format(SCANNING_RANGE_ERROR, 500);
                        }
                        break;

                    case "TimeOut":
                        if (_timeOut < MIN_TIME_OUT || _timeOut > MAX_TIME_OUT)
                        {
                            errorMessage = string.Format(TIMEOUT_RANGE_ERROR, MIN_TIME_OUT, MAX_TIME_OUT);
                        }
                        break;
                }

                return errorMessage;
            }
        }
        #endregion


        #region Implementation of IHaveHelpId

        /// <summary>
        /// Uses the full name of the runtime type as the help identifier.
        /// </summary>
        public string HelpID
        {
            get { return this.GetType().ToString(); }
        }
        #endregion
    }
}
