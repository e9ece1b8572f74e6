/*
 * Holds a CPE's QoS settings for editing: admin state, VoIP flag, and uplink and downlink queue
 * view models. Values are compared with the data passed to InitView to report what changed.
 * InitView must run before IsDirty, AdminStateDirty, IsVoIpDirty or VoipStateDirty are read,
 * because they dereference _initQosConfig. Changing the VoIP flag is passed on to both queue
 * models once they exist. The optional BTS supplies VoIP support and the BTS-side QoS mode used
 * for the notification text.
 */
using System.Linq.Expressions;
using System.Windows;
using Caliburn.Micro;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    public class QosCpeConfigurationDialogViewModel : ObjectViewModel<IDevice>
    {
        /// <summary>
        /// The loaded configuration, kept as the baseline for every dirty check.
        /// </summary>
        private IQosCpeData _initQosConfig;
        private GlobalConsts.eAdminState _adminState;
        private CpeQosQueuesViewModel _upQosData;
        private CpeQosQueuesViewModel _downQosData;
        private ICpe _device;
        private bool _isVoIpEnabled;
        private IBts _bts;

        public bool IsDirty
        {
            get
            {
                // Admin state is compared with the loaded Mode, so both must use the same enum.
                return _adminState != _initQosConfig.Mode || _upQosData.IsDirty || _downQosData.IsDirty ||
                       IsVoIpDirty;
            }
        }

        public bool IsReadOnly { get; private set; }

        public bool IsQosCpeConfigurationValid
        {
            get
            {
                // Invalid until InitView creates both queue models. With admin state off, weights
                // are not checked. Otherwise, either direction showing a weight validation makes
                // the configuration invalid.
                if (_upQosData == null || _downQosData == null)
                {
                    return false;
                }
                if (_adminState == GlobalConsts.eAdminState.off)
                {
                    return true;
                }
                if (!_upQosData.IsWeightValidationVisible && !_downQosData.IsWeightValidationVisible)
                {
                    return true;
                }
                return false;
            }
        }

        public bool AdminStateVisibility { get; set; }

        public bool IsVoipSupported
        {
            get
            {
                if (_bts == null)
                {
                    return false;
                }
                // VoIP is offered only when a BTS is known, it supports VoIP, and the device is
                // not a PTP CPE.
                if (_bts.Support.VoiceOverIp && !(_device is ICpePtp))
                {
                    return true;
                }
                return false;
            }
        }

        public string VoipNotification
        {
            get
            {
                if (_bts == null)
                {
                    return "";
                }
                const string notEnabled = "To activate QoS/VoIP, this option must also be enabled at the HBS";
                string str = "";
                // The warning appears only when CPE QoS is on and VoIP is enabled here, while the
                // BTS runs 802.11, AUTO, DOT1P or TOS mode with VoIP off. Otherwise the text is
                // empty.
                if (IsVoIpConfigAllowed && IsVoIpEnabled)
                {
                    if ((GlobalConsts.eQoSMode.E_802_11 == _bts.Qos.Mode ||
                         GlobalConsts.eQoSMode.AUTO == _bts.Qos.Mode ||
                         (GlobalConsts.eQoSMode.DOT1P == _bts.Qos.Mode || _bts.Qos.Mode == GlobalConsts.eQoSMode.TOS)) &&
                        !_bts.Qos.IsVoIpEnabled)
                    {
                        str += notEnabled;
                    }
                }
                return str;
            }
        }

        public bool IsVoIpConfigAllowed
        {
            get { return !(AdminState == GlobalConsts.eAdminState.off); }
        }

        public bool IsVoIpEnabled
        {
            get { return _isVoIpEnabled; }
            set
            {
                _isVoIpEnabled = value;
                NotifyOfPropertyChange(() => IsVoIpEnabled);
                NotifyOfPropertyChange(() => VoipNotification);
                // Before InitView creates the queues, this call returns without effect.
                UpdateQueuesAccordingVoIpState(_isVoIpEnabled);

            }
        }

        public bool IsVoIpDirty
        {
            // Same comparison as VoipStateDirty.
            get { return !Equals(IsVoIpEnabled, _initQosConfig.VoIpState); }
        }

        public GlobalConsts.eAdminState AdminState
        {
            get { return _adminState; }
            set
            {
                _adminState = value;
                NotifyOfPropertyChange(() => AdminState);
                // VoIP configuration depends on the admin state, so its availability is refreshed
                // as well.
                NotifyOfPropertyChange(() => IsVoIpConfigAllowed);
            }
        }

        public bool AdminStateDirty
        {
            get { return !(_adminState == _initQosConfig.Mode); }
        }

        public bool VoipStateDirty
        {
            get { return !(_isVoIpEnabled == _initQosConfig.VoIpState); }
        }

        public CpeQosQueuesViewModel UpQosData
        {
            get { return _upQosData; }
            private set
            {
                _upQosData = value;
                NotifyOfPropertyChange(() => UpQosData);
            }
        }

        public CpeQosQueuesViewModel DownQosData
        {
            get { return _downQosData; }
            private set
            {
                _downQosData = value;
                NotifyOfPropertyChange(() => DownQosData);
            }
        }

        public QosCpeConfigurationDialogViewModel(ICpe device, IBts bts) : base(device)
        {
            _device = device;
            _bts = bts;
            // The owning dialog can hide the admin-state control by clearing AdminStateVisibility
            // after construction.
            IsReadOnly = true;
            AdminStateVisibility = true;
        }

        public void InitView(IQosCpeData initQosConfig)
        {
            _initQosConfig = initQosConfig;

            AdminState = _initQosConfig.Mode;
            // Setting this runs before the queue models exist, so the queues are not updated here.
            IsVoIpEnabled = _initQosConfig.VoIpState;

            UpQosData = new CpeQosQueuesViewModel(_device, DSDirection.US, initQosConfig.QosUpData, _initQosConfig,
                                                  _initQosConfig.GeneralUpMir);
            DownQosData = new CpeQosQueuesViewModel(_device, DSDirection.DS, _initQosConfig.QosDownData, _initQosConfig,
                                                    _initQosConfig.GeneralDownMir);

            // Applies the loaded VoIP state to the newly created queues, which the setter above
            // could not do.
            UpdateQueuesAccordingVoIpState(IsVoIpEnabled);
        }

        private void UpdateQueuesAccordingVoIpState(bool isVoIpEnabled)
        {
            if (UpQosData == null || DownQosData == null)
            {
                return;
            }
            UpQosData.UpdateVoIpState(isVoIpEnabled);
            DownQosData.UpdateVoIpState(isVoIpEnabled);
        }
    }
}
