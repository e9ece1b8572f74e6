/*
 * Adds a GPS antenna type to the base transmit antenna page, reusing TxAntennaView. The type is
 * loaded from m_initialValues in InitPageFields, written back in UpdateInitialValues and compared
 * against it in FindDirtyAttributes, which also writes the new type to the device's GpsAntennaType
 * MIB attribute when asked.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using Caliburn.Micro;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    [UseView("TxAntennaView")]
    internal class TxAntennaHbsViewModel : TxAntennaViewModel
    {
        private GlobalConsts.GpsAntennaTypes _gpsAntennaType = GlobalConsts.GpsAntennaTypes.Unknown;

        public TxAntennaHbsViewModel(IDevice device) : base(device)
        {
        }

        public GlobalConsts.GpsAntennaTypes GpsAntennaType
        {
            get { return _gpsAntennaType; }
            set
            {
                // Equal values return early, so no change notification is raised.
                if (_gpsAntennaType == value)
                {
                    return;
                }

                _gpsAntennaType = value;
                NotifyOfPropertyChange(() => GpsAntennaType);
            }
        }

        public override bool GpsAntennaSupported
        {
            get
            {
                // True only when the device supports SFP and the GPS antenna type is Sts or Screw.
                return m_device.Support.SfpSupported && CanConfigGpsAntenna;
            }
        }

        public bool CanConfigGpsAntenna
        {
            get
            {
                return _gpsAntennaType == GlobalConsts.GpsAntennaTypes.Sts || _gpsAntennaType == GlobalConsts.GpsAntennaTypes.Screw;
            }
        }

        protected override void InitPageFields()
        {
            base.InitPageFields();
            GpsAntennaType = m_initialValues.GpsAntennaType;
        }

        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            m_initialValues.GpsAntennaType = _gpsAntennaType;
        }

        protected override bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            // The base result is kept; a changed GPS type only adds to it, marking both the page
            // and the data dirty.
            m_isPageDirty = base.FindDirtyAttributes(isAddToQueueRequired);

            if (_gpsAntennaType != m_initialValues.GpsAntennaType)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.GpsAntennaType, (int)_gpsAntennaType);
                }
                m_isPageDirty = true;
                _isDataDirty = true;
            }

            return m_isPageDirty;
        }

        public override void OnActivate()
        {
            // The supported flag is re-announced on each activation, since its getter reads device
            // support and the current type.
            NotifyOfPropertyChange(() => GpsAntennaSupported);
            UpdateEirpValue();
            base.OnActivate();
        }
    }
}
