/*
 * Edits the sector-wide link quality detection settings: an enabled flag, a detection threshold
 * and a detection time. Values are loaded from the device together with a snapshot of the initial
 * values. SetData writes only the attributes that differ from that snapshot, and
 * UpdateInitialValues then makes the current values the new baseline. Refresh reloads both current
 * and initial values and tells the view, so it can be called after the device data changes.
 */
using System.Linq.Expressions;
using LogoFX.ViewModels;
using WmuxDALIntefaces;
using BrireNor.WinForm;
using BraveRo.Dialogs.ViewModels;
using LogoFX.Async;
using System.Windows;
using Caliburn.Micro;
using System.Windows.Controls;


namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Link Quality Detection Configuration ViewModel
    /// </summary>
    internal class LinkQualityDetectionHbsConfigViewModel : ObjectViewModel<IBtsSector>
    {
        #region Fields

        /// <summary>
        /// Each setting has a live value and the value last loaded or accepted, used by IsDirty and
        /// SetData.
        /// </summary>
        bool _isEnabled;
        bool _isEnabledInitial;
        int _threshold;
        int _thresholdInitial;
        int _time;
        int _timeInitial;

        #endregion Fields

        #region Constructor

        public LinkQualityDetectionHbsConfigViewModel(IBtsSector device)
            : base(device)
        {
            // Both live and initial values start equal, so a new instance is never dirty.
            Refresh(device);
        }

        #endregion Constructor

        #region Properties

        public bool LinkQualityDetectionEnabled
        {
            get { return _isEnabled; }
            set
            {
                _isEnabled = value;
                NotifyOfPropertyChange(() => LinkQualityDetectionEnabled);
            }
        }

        public int DetectionThreshold
        {
            get { return _threshold; }
            set
            {
                _threshold = value;
                NotifyOfPropertyChange(() => DetectionThreshold);
            }
        }

        public int DetectionTime
        {
            get { return _time; }
            set
            {
                _time = value;
                NotifyOfPropertyChange(() => DetectionTime);
            }
        }

        /// <summary>
        /// Threshold and time changes count only while enabled. For example, disabling and then
        /// editing the threshold yields true only because the enabled flag changed.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (_isEnabled != _isEnabledInitial)
                {
                    return true;
                }
                if (_isEnabled)
                {
                    if (_threshold != _thresholdInitial || _time != _timeInitial)
                    {
                        return true;
                    }
                }
                return false;
            }
        }

        public bool HasError
        {
            get 
            {
                // Always false; no validation is performed on the threshold or time.
                return false;
            }
        }

        #endregion Properties

        public void SetData()
        {
            if (IsDirty)
            {
                if (_isEnabled != _isEnabledInitial)
                {
                    // The enabled flag is written as 2 for on and 1 for off.
                    Model.SetAttributeData(MibAttributes.LinkQualityActive, _isEnabled ? 2 : 1);
                }
                // Threshold and time are sent only while enabled, so edits made while disabled are
                // never written.
                if (_isEnabled)
                {
                    if (_threshold != _thresholdInitial)
                    {
                        Model.SetAttributeData(MibAttributes.LinkQualityDetectionThreshold, _threshold);
                    }
                    if (_time != _timeInitial)
                    {
                        Model.SetAttributeData(MibAttributes.LinkQualityDetectionTime, _time);
                    }
                }
            }
        }


        /// <summary>
        /// SetData leaves the snapshot untouched; call this afterwards or the same values count as
        /// dirty and are resent.
        /// </summary>
        public void UpdateInitialValues()
        {
            _isEnabledInitial = _isEnabled;
            _thresholdInitial = _threshold;
            _timeInitial = _time;
        }

        public void Refresh(IBtsSector device)
        {
            // Writes fields directly, so the three notifications below are what update the view.
            _isEnabled = device.LinkQualityDetection.IsEnabled;
            _isEnabledInitial = _isEnabled;
            _threshold = device.LinkQualityDetection.DetectionThreshold;
            _time = device.LinkQualityDetection.DetectionTime;
            _thresholdInitial = _threshold;
            _timeInitial = _time;
            NotifyOfPropertyChange(() => LinkQualityDetectionEnabled);
            NotifyOfPropertyChange(() => DetectionThreshold);
            NotifyOfPropertyChange(() => DetectionTime);
        }
    }
}
