using Caliburn.Micro;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// The maximum information rate (MIR) of a link or HSU, downlink and uplink in Mbps, as the
    /// Ethernet pages and the registration dialogs edit it; the owners read the current values and
    /// write them to the device.
    /// </summary>
    public class MaximumInformationRateViewModel : PropertyChangedBase
    {
        private readonly IDevice _device;
        private double _currentMirDownLink;
        private double _currentMirUpLink;
        private bool _isExpanderExpanded;
        private bool _isMirConfigurationEnabled;

        public MaximumInformationRateViewModel(IDevice device)
        {
            _device = device;
        }

        public IDevice Device { get { return _device; } }

        public double CurrentMIRDownLink
        {
            get { return _currentMirDownLink; }
            set { _currentMirDownLink = value; NotifyOfPropertyChange(() => CurrentMIRDownLink); NotifyOfPropertyChange(() => IsDirty); }
        }

        public double CurrentMIRUpLink
        {
            get { return _currentMirUpLink; }
            set { _currentMirUpLink = value; NotifyOfPropertyChange(() => CurrentMIRUpLink); NotifyOfPropertyChange(() => IsDirty); }
        }

        public double InitialMIRDownLink { get; set; }

        public double InitialMIRUpLink { get; set; }

        public double MaxMIRDownLink { get; set; }

        public double MaxMIRUpLink { get; set; }

        public bool IsDirty
        {
            get { return _currentMirDownLink != InitialMIRDownLink || _currentMirUpLink != InitialMIRUpLink; }
        }

        public bool IsExpanderExpanded
        {
            get { return _isExpanderExpanded; }
            set { _isExpanderExpanded = value; NotifyOfPropertyChange(() => IsExpanderExpanded); }
        }

        public bool IsMIRConfigurationEnabled
        {
            get { return _isMirConfigurationEnabled; }
            set { _isMirConfigurationEnabled = value; NotifyOfPropertyChange(() => IsMIRConfigurationEnabled); }
        }
    }
}
