/*
 * Antenna page that edits the device's GPS antenna type. Setting InitialValues reloads the type
 * from the device and records it as the baseline for dirty detection. Saving stages the MIB
 * attribute, sends the GPS antenna set request and moves the baseline forward only on success.
 */
using System.Collections.Generic;
using LogoFX.Async;
using LogoFX.Data;
using LogoFX.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Core;

namespace PelveTro.Dialogs.ViewModels
{
    class TxAntennaOsuViewModel : PageViewModel
    {
        /// <summary>
        /// Starts as NotSupported, so configuration stays disabled until InitPageFields reads the
        /// device value.
        /// </summary>
        private GlobalConsts.GpsAntennaTypes _gpsAntennaType = GlobalConsts.GpsAntennaTypes.NotSupported;

        public TxAntennaOsuViewModel(IDevice device)
            : base(device)
        {
            Name = "Antenna";
        }

        public GlobalConsts.GpsAntennaTypes GpsAntennaType
        {
            get { return _gpsAntennaType; }
            set
            {
                // Notifies only when the value actually changes.
                if (_gpsAntennaType != value)
                {
                    _gpsAntennaType = value;
                    NotifyOfPropertyChange(() => GpsAntennaType);
                }
            }
        }

        public bool GpsAntennaSupported { get { return CanConfigGpsAntenna; } }

        public bool CanConfigGpsAntenna
        {
            // True only for Internal or External; NotSupported and any other value disable
            // configuration.
            get { return _gpsAntennaType == GlobalConsts.GpsAntennaTypes.Internal || _gpsAntennaType == GlobalConsts.GpsAntennaTypes.External; }
        }

        /// <summary>
        /// Direct cast, so a device that is not an IInternetSyncDevice throws InvalidCastException
        /// here.
        /// </summary>
        public IInternetSyncDevice Device { get { return (IInternetSyncDevice)m_device; } }

        GlobalConsts.GpsAntennaTypes _gpsAntennaTypeInitial = GlobalConsts.GpsAntennaTypes.NotSupported;
        /// <summary>
        /// Dirty means the current type differs from the last loaded or saved value.
        /// </summary>
        internal override bool IsPageDirty { get { return _gpsAntennaType != _gpsAntennaTypeInitial; } }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                base.InitialValues = value;
                // The base setter runs first, then the page reloads from the device.
                InitPageFields();
            }
        }

        protected override void InitPageFields()
        {
            base.InitPageFields();
            GpsAntennaType = Device.GpsAntennaType;
            // The baseline is captured right after loading, so a freshly loaded page is not dirty.
            _gpsAntennaTypeInitial = GpsAntennaType;
        }

        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            _gpsAntennaTypeInitial = _gpsAntennaType;
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // When nothing changed, no request is sent and the callback is never invoked.
            if (!IsPageDirty)
            {
                return;
            }

            AddDirtyValuestToSetList();

            m_device.SetDataRequest(BLConsts.eMPBLInterrupts.GpsAntennaType_Set, arg =>
            {
                // The baseline advances only on a successful response, so a failed save leaves the
                // page dirty.
                if (arg != null && arg.Error == null)
                {
                    UpdateInitialValues();
                }
                callback(arg);
            });
        }

        protected override void AddDirtyValuestToSetList()
        {
            m_device.SetAttributeData(MibAttributes.GpsAntennaType, (int)_gpsAntennaType);
        }

        public override void OnActivate()
        {
            // Raised before base activation so the view re-reads the support flag each time the
            // page is shown.
            NotifyOfPropertyChange(() => GpsAntennaSupported);

            base.OnActivate();
        }
    }
}
