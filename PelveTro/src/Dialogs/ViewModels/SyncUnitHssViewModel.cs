/*
 * Extends the HSS page for sync units with an EHssConfigViewModel child that holds Ethernet HSS
 * parameters. Enabling HSS picks the desired state from the interfaces the device implements, and
 * the child's errors, validation and dirty state count only while HSS is enabled. The child writes
 * attributes through SetCallback to the same device, and InitPageFields and UpdateInitialValues
 * run the base step before the child's.
 */
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    [UseView("HssView")]
    class SyncUnitHssViewModel : HssViewModel
    {
        #region Fields

        private EHssConfigViewModel _ethernetHssParameters;

        #endregion

        #region Properties

        public ISyncDevice Model
        {
            get { return (ISyncDevice)m_device; }
        }

        public bool EhsmIpv6NotEmpty
        {
            get
            {
                return !string.IsNullOrEmpty(Model.HssData.HssMonitorData.EhsmIpv6Address);
            }
        }

        public override bool IsEthHssSupported
        {
            get { return true; }
        }

        public EHssConfigViewModel EthernetHssParameters
        {
            get { return _ethernetHssParameters; }
            set
            {
                _ethernetHssParameters = value;
                NotifyOfPropertyChange(() => EthernetHssParameters);
            }
        }

        public override bool IsHssEnabled
        {
            get { return m_isEnabled; }
            set
            {
                m_isEnabled = value;
                if (!m_isEnabled)
                {
                    m_desiredState = eHSSOperatingStates.DISABLED;
                }
                else
                {
                    // The Internet check comes first, so a device implementing both interfaces
                    // gets Internet; a device implementing neither keeps its previous desired
                    // state.
                    if (m_device is IInternetSyncDevice)
                    {
                        m_desiredState = eHSSOperatingStates.Internet;
                    }
                    else
                    {
                        if (m_device is IGeoposiotionSyncDevice)
                        {
                            m_desiredState = eHSSOperatingStates.Geoposition;
                        }
                    }
                }

                NotifyOfPropertyChange(() => IsHssEnabled);
            }
        }

        #endregion

        #region Overrides

        internal override bool IsErrorOnPage
        {
            get
            {
               // Child errors are ignored while HSS is disabled.
               return (EthernetHssParameters != null && IsHssEnabled && EthernetHssParameters.IsErrorOnPage);
            }
        }
        internal override bool ValidationEnabled
        {
            get
            {
                return m_beginValidation;
            }
            set
            {
                m_beginValidation = value;

                // The flag is always stored, but reaches the child only while HSS is enabled.
                if (EthernetHssParameters != null && IsHssEnabled)
                {
                    EthernetHssParameters.ValidationEnabled = value;

                }
            }
        }
        #endregion

        public SyncUnitHssViewModel(ISyncDevice device)
            : base(device)
        {
            EthernetHssParameters = new EHssConfigViewModel(this.SetCallback);
            // IsIsu needs both an IInternetSyncDevice and TcSupported; the cast to ISupportSync
            // throws if the support object does not implement it.
            EthernetHssParameters.IsIsu = m_device is IInternetSyncDevice && ((ISupportSync)m_device.Support).TcSupported;
        }

        internal override void CreateWarningMessage()
        {
            if (EthernetHssParameters != null && EthernetHssParameters.IsIsu)
            {
                // Only ISU setups decide whether a reset is required; others leave IsResetRequired
                // as it was.
                IsResetRequired = EthernetHssParameters.CheckResetRequired;
            }
        }

        internal override void UpdateInitialValues()
        {
            base.UpdateInitialValues();
            EthernetHssParameters.UpdateInitialValues();
        }

        protected override void InitPageFields()
        {
            base.InitPageFields();
            // The child is seeded from the same m_initialValues the base step has just used.
            EthernetHssParameters.Init(m_initialValues);
        }

        private void SetCallback(string attrName, object value)
        {
            // Every child attribute is written with 0 as the final argument.
            m_device.SetAttributeData(attrName, value, 0);
        }

        protected override bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            m_isPageDirty = base.FindDirtyAttributes(isAddToQueueRequired);

            // With no child the result is false, although m_isPageDirty still holds the base
            // result.
            if (EthernetHssParameters == null) return false;

            if (isAddToQueueRequired && IsHssEnabled)
            {
                // Child values are queued with the current desired state only when queuing is
                // requested and HSS is enabled.
                EthernetHssParameters.SetData(m_desiredState, false);
            }
            if (IsHssEnabled)
            {
                // The page is dirty if the base attributes changed or, with HSS enabled, the child
                // reports changes.
                m_isPageDirty = m_isPageDirty || EthernetHssParameters.IsDirty;
            }

            return m_isPageDirty;
        }
    }
}
