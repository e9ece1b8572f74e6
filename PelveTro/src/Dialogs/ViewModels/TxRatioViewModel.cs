using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// The asymmetric Tx ratio (ATDD) of the Ethernet, GPS-sync and PtP link pages: the desired ratio
    /// chosen by the user within the device's bounds. While the HSS operating state is not one that
    /// lets this unit choose (a slave follows the master), the current ratio is shown and kept.
    /// </summary>
    public class TxRatioViewModel : PropertyChangedBase
    {
        private readonly IDevice _device;
        private IAsymmetric _asymmetricConfig;
        private int _currentAtddValue;
        private int _initialAtddValue;
        private bool _isEditable = true;
        private bool _isTxPhaseNormal = true;
        private bool _isWiMaxEnabled;

        public TxRatioViewModel(IDevice device)
        {
            _device = device;
        }

        public IDevice Device { get { return _device; } }

        public IAsymmetric AsymmetricConfig
        {
            get { return _asymmetricConfig; }
            set
            {
                _asymmetricConfig = value;
                if (value != null)
                {
                    _initialAtddValue = value.DesiredRatio;
                    CurrentAtddValue = value.DesiredRatio;
                }
                NotifyOfPropertyChange(() => AsymmetricConfig);
                NotifyOfPropertyChange(() => MinBound);
                NotifyOfPropertyChange(() => MaxBound);
            }
        }

        /// <summary>The chosen ratio (per mille of the frame given to this side); 500 is symmetric.</summary>
        public int CurrentAtddValue
        {
            get { return _currentAtddValue; }
            set
            {
                _currentAtddValue = value;
                NotifyOfPropertyChange(() => CurrentAtddValue);
                NotifyOfPropertyChange(() => IsDirty);
                NotifyOfPropertyChange(() => WarningMessage);
            }
        }

        public int MinBound { get { return _asymmetricConfig == null ? 0 : _asymmetricConfig.GetMinBound(); } }

        public int MaxBound { get { return _asymmetricConfig == null ? 0 : _asymmetricConfig.GetMaxBound(); } }

        public string WarningMessage
        {
            get { return _asymmetricConfig == null ? string.Empty : _asymmetricConfig.GetWarningMessage(_currentAtddValue); }
        }

        public bool IsDirty
        {
            get { return _asymmetricConfig != null && _isEditable && _currentAtddValue != _initialAtddValue; }
        }

        public bool IsEditable
        {
            get { return _isEditable; }
            private set { _isEditable = value; NotifyOfPropertyChange(() => IsEditable); NotifyOfPropertyChange(() => IsDirty); }
        }

        /// <summary>With the Tx phase inverted the ratio is the master's mirror and only shown.</summary>
        public bool IsTxPhaseNormal
        {
            get { return _isTxPhaseNormal; }
            set { _isTxPhaseNormal = value; NotifyOfPropertyChange(() => IsTxPhaseNormal); }
        }

        public bool IsWiMaxEnabled
        {
            get { return _isWiMaxEnabled; }
            set { _isWiMaxEnabled = value; NotifyOfPropertyChange(() => IsWiMaxEnabled); NotifyOfPropertyChange(() => IsLowerCbwBoundsVisible); }
        }

        /// <summary>The lower bounds that narrow channels allow are shown unless WiMAX coexistence fixes the ratio.</summary>
        public bool IsLowerCbwBoundsVisible
        {
            get { return !_isWiMaxEnabled; }
        }

        /// <summary>
        /// The ratio can be chosen only by a unit without hub-site sync, an independent unit or the hub-site
        /// master; a client or slave takes the master's current ratio.
        /// </summary>
        public void UpdateFromAsymmetricConfiguration(GlobalConsts.eHSSOperatingStates hssState)
        {
            IsEditable = hssState == GlobalConsts.eHSSOperatingStates.Undefined ||
                         hssState == GlobalConsts.eHSSOperatingStates.NOT_SUPPORTED ||
                         hssState == GlobalConsts.eHSSOperatingStates.INU ||
                         hssState == GlobalConsts.eHSSOperatingStates.HSM ||
                         hssState == GlobalConsts.eHSSOperatingStates.master;
            if (!_isEditable && _asymmetricConfig != null)
            {
                CurrentAtddValue = _asymmetricConfig.CurrentRatio;
            }
        }

        /// <summary>Makes the device's desired ratio the chosen one, as when the page is refreshed.</summary>
        public void SyncAssymetricConfigRatios()
        {
            if (_asymmetricConfig == null)
                return;
            _asymmetricConfig.DesiredRatio = _currentAtddValue;
            _initialAtddValue = _currentAtddValue;
            NotifyOfPropertyChange(() => IsDirty);
        }
    }
}
