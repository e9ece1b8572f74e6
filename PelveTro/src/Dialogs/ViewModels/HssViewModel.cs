/*
 * Edits whether HSS is active on a BTS and which HSS operating state it should have. Assigning
 * InitialValues stores the HSS data and runs InitPageFields, which copies the desired state into
 * m_initialDesiredState and sets IsHssEnabled. The IsHssEnabled setter then either forces
 * NotActive or chooses a state through InitDesiredStateValue. FindDirtyAttributes compares the
 * desired state with that baseline and can queue the HssDesiredState attribute; SetDirtyAttributes
 * sends the queue and moves the baseline forward when the request succeeds.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LogoFX.Data;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.Async;
using System.Linq.Expressions;
using WmuxDALIntefaces.Interfaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class HssViewModel : PageViewModel
    {
        #region fields

        /// <summary>
        /// Current desired HSS state shown in the page; the IsHssEnabled setter and
        /// InitDesiredStateValue change it.
        /// </summary>
        protected GlobalConsts.eHSSOperatingStates m_desiredState;
        protected bool m_isEnabled;
        protected IHssData m_initialValues;
        protected IList<string> m_states;
        /// <summary>
        /// Baseline desired state; FindDirtyAttributes compares against it and UpdateInitialValues
        /// advances it.
        /// </summary>
        protected GlobalConsts.eHSSOperatingStates m_initialDesiredState;

        #endregion

        #region internal properties

        internal override bool IsPageDirty
        {
            // Passes false, so reading this property does not queue attributes.
            get { return FindDirtyAttributes(false); }
        }

        /// <summary>
        /// if we have errors in current page except empty field Description
        /// </summary>
        internal override bool IsErrorOnPage
        {
            get
            {
                // The page always reports no errors.
                m_isErrorOnPage = false;
                return m_isErrorOnPage;
            }
        }

        internal override bool ValidationEnabled
        {
            get { return m_beginValidation; }
            set
            {
                m_beginValidation = value;
            }
        }

        #endregion

        #region public properties
        internal override Dictionary<BLConsts.eConfigPages, IModel> InitialValues
        {
            set
            {
                // A dictionary without the HSS page, or with a value of another type, is ignored
                // and the previous baseline is kept.
                if (!value.ContainsKey(BLConsts.eConfigPages.hss))
                {
                    return;
                }
                var initialData = value[BLConsts.eConfigPages.hss] as IHssData;
                if (initialData == null)
                {
                    return;
                }

                m_initialValues = initialData;
                InitPageFields();
            }
        }

        #region public Model related

        public virtual GlobalConsts.eHSSOperatingStates DesiredState
        {
            get { return m_desiredState; }
            set { m_desiredState = value; NotifyOfPropertyChange(() => DesiredState); }
        }

        public virtual bool IsHssEnabled
        {
            get
            {
                return m_isEnabled;
            }
            set
            {
                // Disabling writes NotActive to the field without a DesiredState notification, and
                // copies it into the shared BTS helper when one exists.
                m_isEnabled = value;

                if (!m_isEnabled)
                {
                    m_desiredState = GlobalConsts.eHSSOperatingStates.NotActive;

                    if (SharedDataHelper != null)
                    {
                        ((BtsPageDataHelper)SharedDataHelper).HssOperationState = GlobalConsts.eHSSOperatingStates.NotActive;
                    }
                }
                else
                {
                    // Enabling chooses the desired state through InitDesiredStateValue.
                    InitDesiredStateValue();
                }

                NotifyOfPropertyChange(() => IsHssEnabled);
            }
        }

        /// <summary>
        /// Direct cast, so reading Model throws InvalidCastException when the device is not an
        /// IBts.
        /// </summary>
        public IBts Model { get { return (IBts)m_device; } }

        public IList<string> States { get { return m_states; } }

        public virtual bool IsHssSupported
        {
            // HSS counts as supported once data is loaded and the current operating state is not
            // InSoftware.
            get { return m_initialValues != null && m_initialValues.HssMonitorData.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.InSoftware; }
        }

        public string HssFixStateText
        {
            get { return IsHssSupported ? GlobalResource.hssTxtInu : GlobalResource.genTxtNotSupported; }
        }

        public virtual bool IsEthHssSupported
        {
            get { return ((IBts)m_device).Support.EthHssSupported && m_initialValues != null && m_initialValues.IsHssEthSupportedHw; }
        }           

        public bool IsNotSyncDevice
        {
            get { return !(m_device is ISyncDevice); }
        }

        public bool EhsmIpv6NotEmpty
        {
            get { return !string.IsNullOrEmpty(Model.HssData.HssMonitorData.EhsmIpv6Address); }
        }
        #endregion

        #endregion

        public HssViewModel(IDevice device) : base(device) 
        {
            ValidationEnabled = false;
            Name = GlobalResource.frmCnfgMilRTMsg_HSSHeading;

            // Lists two states; when the BTS has limited eHSS support the HSM entry is removed,
            // leaving one.
            m_states = new List<string>
            {
                GlobalResource.hssTxtHSM,
                GlobalResource.hssTxtHscCt
            };

            if (m_device is IBts && ((IBts)m_device).Support.LimitedEhssSupported)
            {
                m_states.Remove(GlobalResource.hssTxtHSM);
            }

            AddEvents();
        }

        internal override void UpdateInitialValues()
        {
            m_initialDesiredState = m_desiredState;
        }

        internal override void SetDirtyAttributes(ResultCallback<IUIResponse> callback)
        {
            // Passes true, so the changed state is queued on the device while it is detected.
            var atLeastOne = FindDirtyAttributes(true);

            if (atLeastOne)
            {
                // When nothing is queued on the device, the baseline is updated and an empty
                // response is reported without sending a request.
                if (m_device.HasDataToSet)
                {
                    m_device.SetDataRequest(BLConsts.eMPBLInterrupts.HSS_ACT_NAME, args =>
                    {
                        if (args != null && args.Error == null)
                        {
                            UpdateInitialValues();
                        }

                        callback(args);
                    });
                }
                else
                {
                    UpdateInitialValues();
                    callback(new AsyncResponceEventArgs<IUIResponse>());
                }
            }
        }

        internal override void CreateWarningMessage()
        {
            if (m_desiredState != m_initialDesiredState)
            {
                // Warnings appear only when the desired state changed, and they come from the HSS
                // data for the new state.
                var alerts = ((IBts)m_device).HssData.GetAlerts(m_desiredState);

                if (alerts != null && alerts.Count > 0)
                {
                    ConfigurationViewModel.MultipleAlertsManager.AddAlerts(alerts);
                }
            }
        }

        protected override void InitPageFields()
        {
            // The baseline is set before IsHssEnabled, so the state the setter picks matches it. A
            // baseline of NotActive gives a disabled page; any other baseline is restored as the
            // desired state.
            m_initialDesiredState = m_initialValues.DesiredOperatingState;
            IsHssEnabled = m_initialDesiredState != GlobalConsts.eHSSOperatingStates.NotActive;
        }

        #region private functions
        /// <summary>
        /// using for subscrubing on events
        /// </summary>
        private void AddEvents()
        {
        }

        /// <summary>
        /// using for unsubscrubing from events
        /// </summary>
        private void RemoveEvents()
        {
        }

        #region Dirty checking

        /// <summary>
        /// Check page data to find at least one attribute that was changed
        /// </summary>
        /// <param name="isAddToQueueRequired">true - add new attribute with dirty value to queue</param>
        /// <returns></returns>
        protected virtual bool FindDirtyAttributes(bool isAddToQueueRequired = false)
        {
            // The flag is recomputed from scratch on every call.
            m_isPageDirty = false;

            // Undefined is never treated as a change, even if it differs from the baseline.
            if (m_desiredState != GlobalConsts.eHSSOperatingStates.Undefined &&
                m_desiredState != m_initialDesiredState)
            {
                if (isAddToQueueRequired)
                {
                    m_device.SetAttributeData(MibAttributes.HssDesiredState, (int)m_desiredState);
                }

                m_isPageDirty = true;
            }

            return m_isPageDirty;
        }
        #endregion

        #endregion

        #region override functions

        #region validation
        /// <summary>
        /// Validation returns no messages for the whole page or for any field.
        /// </summary>
        public override string Error
        {
            get { return string.Empty; }
        }

        public override string this[string columnName]
        {
            get { return string.Empty; }
        }

        #endregion

        public override void OnDeactivate(bool close)
        {
            // Event handlers are detached before the base deactivation runs.
            RemoveEvents();
            base.OnDeactivate(close);
        }

        #endregion

        private void InitDesiredStateValue()
        {
            try
            {
                // When HSS was off at load and the user enables it, RegularOp is chosen if the
                // external pulse sample app is not running or eHSS support is limited; otherwise
                // Enabled is chosen. If HSS was already on, the loaded state is restored.
                if (m_initialDesiredState == GlobalConsts.eHSSOperatingStates.NotActive)
                {
                    if (Model.HssData.HssMonitorData.ExternalPulsesDetectionStatus == GlobalConsts.eHSSExtPulsesDetectionStatus.SampleAppNotRunning ||
                        m_device is IBts && ((IBts)(m_device)).Support.LimitedEhssSupported)
                    {
                        DesiredState = GlobalConsts.eHSSOperatingStates.RegularOp;
                    }
                    else
                    {
                        DesiredState = GlobalConsts.eHSSOperatingStates.Enabled;
                    }
                }
                else
                {
                    DesiredState = m_initialDesiredState;
                }
            }
            catch (Exception ex)
            {
                // A failure while reading monitor data is logged and leaves the desired state
                // unchanged.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
