/*
 * Wraps one device as a selectable diagnostic entry. Every set of IsSelected raises a change
 * notification, and Ip reads the wrapped device's current address on each get. The device
 * reference is fixed at construction.
 */
namespace WmuxDALImpl
{
    using LogoFX.Data;
    using WmuxDALIntefaces;

    internal class DiagnosticDevice : Model, IDiagnosticDevice
    {
        private readonly IDevice _device;
        private bool _isSelected;

        public DiagnosticDevice(IDevice device)
        {
            _device = device;
        }

        public bool IsSelected
        {
            get
            {
                return _isSelected;
            }
            set
            {
                _isSelected = value;
                NotifyOfPropertyChange(() => IsSelected);
            }
        }

        public string Ip
        {
            get { return _device.IpParams.IPAddress; }
        }

        public IDevice Device
        {
            get { return _device; }
        }
    }
}
