/*
 * Base antenna page that takes its initial antenna values from the pgAntenna entry of the
 * initial-values map and drives an automatic realignment presenter. Initializing, updating initial
 * values and dirty checking are handed to that presenter only while AutoReAlignmentSupported
 * holds, and that property is re-evaluated on each read.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System;
    using System.Collections.Generic;
    using Caliburn.Micro;
    using LogoFX.Data;
    using Telerik.Windows.Controls.DataVisualization;
    using WmuxCommonCS;
    using WmuxDALCommon;
    using WmuxDALIntefaces;

    internal class TxAntennaPageBase : PageViewModel
    {
        protected IAntenna m_initialValues;

        public bool AutoReAlignmentSupported
        {
            get
            {
                // Needs data-layer support for the device, IsConfig set, and an antenna of type
                // RadomeElectronicNeg12DB.
                return IoC.Get<IDataAccess>().DataLayer.IsAutoReAlignmentSupported(m_device) && IsConfig &&
                       m_device is IHaveAntenna && (m_device as IHaveAntenna).Antenna.AntennaType == GlobalConsts.eAntennaType.RadomeElectronicNeg12DB;
            }
        }
        public AutomaticRealignmentPresenterViewModel AutomaticRealignment { get; set; }

        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // A map without a pgAntenna entry, or with one that is not an IAntenna, leaves the
                // previous m_initialValues in place.
                if (!value.ContainsKey(BLConsts.eConfigPages.pgAntenna))
                {
                    return;
                }

                var values = value[BLConsts.eConfigPages.pgAntenna] as IAntenna;
                if (values == null)
                {
                    return;
                }

                m_initialValues = values;
            }
        }

        protected TxAntennaPageBase(IDevice device) : base(device)
        {
            // The presenter is created for every device, whether or not realignment is supported.
            AutomaticRealignment = new AutomaticRealignmentPresenterViewModel(m_device) 
            { VisualParentName = Name };
        }

        protected override void InitPageFields()
        {
            if (AutoReAlignmentSupported)
            {
                AutomaticRealignment.Init(m_initialValues);
            }
        }

        internal override void UpdateInitialValues()
        {
            if (AutoReAlignmentSupported)
            {
                AutomaticRealignment.UpdateInitialValues();
            }
        }

        protected virtual bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            // Starts clean on each call; an exception from the realignment check is logged and
            // swallowed, and the flag is returned as it stood.
            m_isPageDirty = false;

            try
            {
                if (AutoReAlignmentSupported)
                {
                    if (AutomaticRealignment.FindDirtyAttributes(isAddToQueueRequired))
                    {
                        m_isPageDirty = true;
                    }
                }
            }
            catch (Exception e)
            {
               ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return m_isPageDirty;
        }
    }
}
