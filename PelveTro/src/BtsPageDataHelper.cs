/*
 * Holds the state of a BTS settings page on top of PageDataHelper. The setters for TxRatio,
 * SyncProtocol and HssOperationState recompute or re-announce the derived flags
 * AsymmetricRatioSelected and EhssSelected, so bound views refresh those flags whenever their
 * inputs change. The constructor reads the 802.1X authenticator mode from the device's security
 * settings, but only when the device is an IBts.
 */
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALIntefaces;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces.Interfaces;

namespace PelveTro
{
    public class BtsPageDataHelper : PageDataHelper
    {
        private int _txRatio;
        private eTxPhase _txPhase;
        private bool _asymmetricRatioSelected;
        private HssSyncProtocols _syncProtocol;
        private eHSSOperatingStates _hssOperationState;

        /// <summary>
        /// Hard cast of the base device, so reading this throws InvalidCastException if the helper
        /// was built for a device that is not an IBts.
        /// </summary>
        public IBts Device
        {
            get { return (IBts)_device; }
        }

        public BtsPageDataHelper(IDevice device)
            : base(device)
        {
            // For any other device type IsAuthenticator8021X is not set here, and the cast of
            // Security to ISecurityBts is only attempted for BTS devices.
            if (device is IBts)
                IsAuthenticator8021X = ((ISecurityBts)device.Security).Authenticator8021X == Authenticator8021X.Authenticator_mode_8021x;
        }

        public int TxRatio
        {
            get { return _txRatio; }
            set
            {
                _txRatio = value;
                // Only the value 500 counts as symmetric: TxRatio 500 gives false, while any other
                // value, e.g. 750, gives true and raises a change notification.
                AsymmetricRatioSelected = !(_txRatio == 500);
            }
        }

        public eTxPhase TxPhase
        {
            get { return _txPhase; }
            set
            {
                _txPhase = value;
            }
        }

        public HssSyncProtocols SyncProtocol
        {
            get { return _syncProtocol; }
            set
            {
                _syncProtocol = value;
                // EhssSelected has no setter of its own, so changes to either of its inputs must
                // announce it explicitly.
                NotifyOfPropertyChange(() => EhssSelected);
            }
        }

        public eHSSOperatingStates HssOperationState
        {
            get { return _hssOperationState; }
            set
            {
                _hssOperationState = value;
                // Same notification as for SyncProtocol, since the operating state is the other
                // input of EhssSelected.
                NotifyOfPropertyChange(() => EhssSelected);
            }
        }

        public bool AsymmetricRatioSelected
        {
            get { return _asymmetricRatioSelected; }
            // Private so that it can only change by way of TxRatio, keeping the two values
            // consistent.
            private set
            {
                _asymmetricRatioSelected = value;
                NotifyOfPropertyChange(() => AsymmetricRatioSelected);
            }
        }

        /// <summary>
        /// True iff
        /// sync protocol == sync_service or outdoor_gps_sync
        /// and
        /// operation state is neither slave nor master
        /// </summary>
        public bool EhssSelected
        {
            // Example: Outdoor_gps_sync with state master gives false, and Sync_service with any
            // state other than slave or master gives true.
            get
            {
                return ((_syncProtocol == HssSyncProtocols.Sync_service || _syncProtocol == HssSyncProtocols.Outdoor_gps_sync) &&
                       !(HssOperationState == eHSSOperatingStates.slave || HssOperationState == eHSSOperatingStates.master));
            }
        }

        /// <summary>
        /// True if sync service has been bought
        /// </summary>
        public bool SyncServiceEnabled { get; set; }

        /// <summary>
        /// True if WiMax has been bought
        /// </summary>
        public bool WiMaxEnabled { get; set; }

        /// <summary>
        /// MobilityType of selected BTS
        /// </summary>
        public MobilityTypes SelectedMobilityType { get; set; }
    }
}
