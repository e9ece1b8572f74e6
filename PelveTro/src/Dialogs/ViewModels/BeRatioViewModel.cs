/*
 * Holds the sector's editable downlink best-effort percentage, derives uplink as its complement,
 * tracks whether it differs from the value last loaded or applied, and writes both halves to the
 * device only when the value has changed and is in range.
 */
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// The HBS's best-effort (BE) downlink/uplink ratio on the channel page (Gen4 sectors). The device
    /// keeps it as "downlink|uplink" whole percentages (BEPercentage); the two always sum to 100.
    /// </summary>
    public class BeRatioViewModel : ObjectViewModel<IBtsSector>
    {
        private int _downlinkPercentage;
        private int _initialDownlinkPercentage;

        public BeRatioViewModel(IBtsSector device)
            : base(device)
        {
            Refresh(device);
        }

        public int DownlinkPercentage
        {
            get { return _downlinkPercentage; }
            set
            {
                // No range check here: a value such as 120 is kept, gives an uplink of -20 and
                // sets HasError, so SetData skips it.
                _downlinkPercentage = value;
                NotifyOfPropertyChange(() => DownlinkPercentage);
                NotifyOfPropertyChange(() => UplinkPercentage);
                NotifyOfPropertyChange(() => HasError);
            }
        }

        public int UplinkPercentage
        {
            get { return 100 - _downlinkPercentage; }
        }

        public bool IsDirty
        {
            get { return _downlinkPercentage != _initialDownlinkPercentage; }
        }

        public bool HasError
        {
            get { return _downlinkPercentage < 0 || _downlinkPercentage > 100; }
        }

        public void Refresh(IBtsSector device)
        {
            if (device == null || device.BeRatio == null)
                return;
            DownlinkPercentage = device.BeRatio.DownlinkPercentage;
            // The baseline is taken after the setter, so a freshly loaded value is not dirty. A
            // null device or BeRatio leaves both fields as they were.
            _initialDownlinkPercentage = _downlinkPercentage;
        }

        public void UpdateInitialValues()
        {
            // Call after a successful apply so IsDirty turns false without re-reading the device.
            _initialDownlinkPercentage = _downlinkPercentage;
        }

        public void SetData()
        {
            if (IsDirty && !HasError)
            {
                // For a downlink of 70 this writes "70|30".
                Model.SetAttributeData(MibAttributes.BEPercentage, _downlinkPercentage + "|" + UplinkPercentage);
            }
        }
    }
}
