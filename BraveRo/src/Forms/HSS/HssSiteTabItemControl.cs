/*
 * Runs the HSS settings tab for one site. It reads the unit's HSS state through the assigned
 * reflection object and shows a sync status list, an Enabled check box with an operational-state
 * combo, two device status panels and an RFP section, then writes user changes back. The host must
 * set ProductId, OduReflection and CommunityType before calling LoadHssSettings, because most
 * checks read them. Edits raise DirtyChaged; IsDirty, CheckForHSSAlerts and SetDirtyAttrebutes
 * compare the controls with the baseline in m_isHSSEnabled and the combo's initial value, and
 * commit changes through setObjData. When product and hardware both support HSS over Ethernet, a
 * Configure button and dialog replace the inline combo.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using BraveRo.Forms.HSS;
using WmuxBusinessLogic;
using WmuxCommonCS;
using BraveRo.Forms;
using BraveRo;
using WmuxCommonCS;

namespace BraveRo.Forms.HSS
{
    public partial class HssSiteTabItemControl : UserControl
    {
        /// <summary>
        /// Capability source. While it is null, IsHssSupported, HSS2Supported and
        /// IsHssOverTheEthSupported are all false.
        /// </summary>
        private CProductID _productId;
        /// <summary>
        /// Unit HSS state. It is read for current values, given desired values, and then committed
        /// with setObjData.
        /// </summary>
        private CODUReflectionObj _oduReflection;

        /// <summary>
        /// Chooses master or slave handling for the status list, RFP init, GetOperStateSupported
        /// and the install-mode mapping in DetermineUnitOperationMode.
        /// </summary>
        private GlobalConsts.eCommunityType _communityType;

        /// <summary>
        /// Baseline enabled state, as last read from the unit or set after a successful write.
        /// HSSDirty uses it to tell that an unchecked box means the user is disabling HSS.
        /// </summary>
        private bool m_isHSSEnabled;

        /// <summary>
        /// Raised through RiceDirtyChangedEvent when the check box, the combo or the RFP selection
        /// changes, so the host can query IsDirty again.
        /// </summary>
        public event Action<object, EventArgs> DirtyChaged;

        /// <summary>
        /// Write-only. Setting it does not reload the tab; LoadHssSettings has to be called
        /// afterwards.
        /// </summary>
        public CProductID ProductId
        {
            set { _productId = value; }
        }

        public CODUReflectionObj OduReflection
        {
            set { _oduReflection = value; }
        }

        public GlobalConsts.eCommunityType CommunityType
        {
            set { _communityType = value; }
        }

        /// <summary>
        /// Set only by the combo selection handler, and only when HSS2Supported is true.
        /// </summary>
        public GlobalConsts.eHSSOperatingStates HssOpState { get; private set; }

        public bool IsHssSupported
        {
            get { return _productId != null && _productId.HSSSupported; }
        }

        /// <summary>
        /// Gates all RFP logic. It needs both the product flag and HSSActive.
        /// </summary>
        public bool HSS2Supported
        {
            get { return _productId != null && _productId.HSSP2Supported && HSSActive; }
        }

        public bool IsHssOverTheEthSupported
        {
            get { return _productId != null && _productId.HssOverTheEthernetSupported && HSSActive; }
        }

        /// <summary>
        /// Hardware support means the unit reports EthernetOnly or Any as its supported sync
        /// protocol.
        /// </summary>
        public bool IsHssOverTheEthSupportedHardware
        {
            get
            {
                return _oduReflection != null
                    && (_oduReflection.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.EthernetOnly
                    || _oduReflection.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.Any);
            }
        }

        /// <summary>
        /// With no Link.LinkManager, HSS counts as active. Otherwise it needs a reflection whose
        /// current operating state is not NoHSS.
        /// </summary>
        public bool HSSActive
        {
            get
            {
                if (Link.LinkManager == null)
                {
                    return true;
                }
                return _oduReflection != null 
                    && _oduReflection.HSSState != null 
                    && _oduReflection.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.NoHSS;
            }
        }

        /// <summary>
        /// There are two independent sources: an operating-state change, which needs HSS support,
        /// and an RFP change, which also needs HSS2.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                if (IsHssSupported && HSSDirty)
                {
                    return true;
                }
                if (HSS2Supported && HssRfpDirty)
                {
                    return true;
                }
                return false;
            }
        }

        /// <summary>
        /// While checked, the tab is dirty if the combo differs from its initial value. While
        /// unchecked, it is dirty only if the baseline was enabled. Example: the baseline is
        /// enabled and the user unchecks the box, giving true; the baseline is disabled and the box
        /// stays unchecked, giving false.
        /// </summary>
        public bool HSSDirty
        {
            get
            {
                var result = false;
                // While a link is available, HSS edits are never reported dirty, matching the
                // locked controls set in SetHSSConfigurability.
                if (Link.LinkManager != null && Link.LinkManager.LinkAvailable)
                    result = false;
                else
                {
                    if (chkHSSEnabled.Checked)
                    {
                        if (cbxHSSOperStates.IsDirty)
                        {
                            result = true;
                        }
                    }
                    else if (m_isHSSEnabled)
                    {
                        result = true;
                    }
                }
                return result;
            }
        }

        /// <summary>
        /// Passed to the HSM monitor window and to the HSS configuration dialog.
        /// </summary>
        public GlobalConsts.eSites CurrentSite { get; set; }

        public bool IsHssAvailable
        {
            get
            {
                return IsHssSupported && HSSActive;
            }
        }

        /// <summary>
        /// RFP counts only when Enabled is checked and Active is selected. It then needs either a
        /// change in the RFP control, or a unit not yet Active with a current RFP enabled and a
        /// dirty operating state, so switching to Active also sends the RFP. SelectedValue is cast,
        /// and _oduReflection is dereferenced.
        /// </summary>
        private bool HssRfpDirty
        {
            get
            {
                return chkHSSEnabled.Checked 
                    && (GlobalConsts.eHSSOperatingStates) cbxHSSOperStates.SelectedValue == GlobalConsts.eHSSOperatingStates.Active
                    && (HSSRFPStatus.IsDirty || (_oduReflection.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Active
                        && HSSRFPStatus.IsRFPCurrentEnabled && HSSDirty));
            }
        }

        /// <summary>
        /// Controls are built first, handlers are wired next, and the RFP section starts in status
        /// view.
        /// </summary>
        public HssSiteTabItemControl()
        {
            InitializeComponent();
            AddEventHandlers();
            HideRfpStatus(false);

            // Gives the HSCT status panel a callback that resets the unit's acquisition seconds
            // counter.
            hsctDeviceStatus.SetResetSeconds = SetSecondsCounterReset;
        }

        /// <summary>
        /// Fills the tab from the unit; it does nothing unless HSS is supported and active. A new
        /// status list is created on each call, and any exception is logged, leaving the tab partly
        /// filled.
        /// </summary>
        public void LoadHssSettings()
        {
            try
            {
                if (IsHssSupported && HSSActive)
                {
                    //Load Sync status
                    var hssSyncStatusList = new ctlHSSStatusList() { Size = new Size(426, 68) };
                    // Returning here leaves the new status list unattached, so the group keeps its
                    // previous content.
                    if(_oduReflection == null)
                    {
                        return;
                    }
                    // Other community types leave the status list uninitialised, though it is
                    // still added below.
                    switch (_communityType)
                    {
                        case GlobalConsts.eCommunityType.MASTER_SITE:
                            hssSyncStatusList.InitHSSStatusList(GlobalConsts.eSites.MASTER_SITE, GetOperStateSupported());
                            break;
                        case GlobalConsts.eCommunityType.SLAVE_SITE:
                            hssSyncStatusList.InitHSSStatusList(GlobalConsts.eSites.SLAVE_SITE, GetOperStateSupported());
                            break;
                    }

                    // Clearing first stops repeated loads from stacking status lists.
                    // ReRenderTabItemControl relies on this list being Controls[0].
                    grpHSSCurrentStatus.Controls.Clear();
                    hssSyncStatusList.Dock = DockStyle.Fill;
                    grpHSSCurrentStatus.Controls.Add(hssSyncStatusList);
                    this.lblHSSNotify.Visible = false;

                    // Only these three states can be chosen. MonitorOnly is reached by unchecking
                    // Enabled (see GetHSSDesiredValue).
                    var hssOpStateList = new ArrayList
                    {
                        new CHSSState((int)GlobalConsts.eHSSOperatingStates.Active),
                        new CHSSState((int)GlobalConsts.eHSSOperatingStates.Client),
                        new CHSSState((int)GlobalConsts.eHSSOperatingStates.Experimental)
                    };

                    // The display and value members are set before DataSource so the first binding
                    // already uses them. SelectedValue is cast to eHSSOperatingStates throughout
                    // the class.
                    this.cbxHSSOperStates.DisplayMember = "CurrentOperatingStateDisplayValue";
                    this.cbxHSSOperStates.ValueMember = "CurrentOperatingState";
                    this.cbxHSSOperStates.DataSource = hssOpStateList;

                    // Syncs the check box with the unit. If Checked changes, the CheckedChanged
                    // handler runs and raises DirtyChaged.
                    UpdateOperStateValue();

                    if (HSS2Supported)
                    {
                        HSS2Initiate();
                    }

                    GlobalConsts.eUnitOperationStates operationMode;

                    // Configurability is applied first, then the current values, but only when HSS
                    // is enabled; when it is disabled the RFP group is hidden.
                    if (_oduReflection.HSSState != null)
                    {
                        operationMode = DetermineUnitOperationMode();
                        SetHSSConfigurability(operationMode);
                        if (chkHSSEnabled.Checked)
                        {
                            InitOperStateValue();
                            LoadHssRfpTable();

                            hsmDeviceStatus.UpdateMonitorData(_oduReflection.HSSState);
                            hsctDeviceStatus.UpdateMonitorData(_oduReflection.HSSState);
                        }
                        else
                        {
                            HideHSS2(true);
                        }
                    }

                    // The Ethernet layout needs both product support and hardware support.
                    ReRenderTabItemControl(this.IsHssOverTheEthSupported && this.IsHssOverTheEthSupportedHardware);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reloads the enabled baseline and the check box from the unit; it returns early without a
        /// reflection or HSS state.
        /// </summary>
        public void UpdateOperStateValue()
        {
            if (_oduReflection == null || _oduReflection.HSSState == null)
            {
                return;
            }

            try
            {
                m_isHSSEnabled = IsHSSEnabled();
                chkHSSEnabled.Checked = this.m_isHSSEnabled;
                // In Ethernet mode the box is disabled while the unit reports HSS off, so changes
                // then go through the Configure dialog.
                if (IsHssOverTheEthSupported && IsHssOverTheEthSupportedHardware)
                {
                    chkHSSEnabled.Enabled = m_isHSSEnabled;
                }
                // Called directly because setting Checked to its current value raises no
                // CheckedChanged event.
                UpdateControlsState();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
          
            // Placed outside the try block, so the RFP refresh still runs after a logged failure
            // above.
            if (HSS2Supported)
            {
                HSSRFPStatus.RefreshRFP();
            }
        }

        /// <summary>
        /// Applies pending edits and returns true when nothing is dirty. The operating state is
        /// written before the RFP, and the result is true only if every attempted write succeeded.
        /// Example: the state write succeeds and the RFP write fails, giving false.
        /// </summary>
        public bool SetDirtyAttrebutes()
        {
            if (!IsDirty)
            {
                return true;
            }

            var setRfpIsDirty = false;
            var resetResult = true;

            // Both the desired state and the RFP decision are captured before any write.
            // SetHssOperatingState resets the combo baseline, which would change HSSDirty and so
            // HssRfpDirty afterwards.
            var hssOpDesiredState = GetHSSDesiredValue();
            var pulsePatern = GlobalConsts.eHSSExtPulseTypes.eHssExtPulsNotSupported;
            if (HSS2Supported && HssRfpDirty)
            {
                pulsePatern = HSSRFPStatus.RFPStatus;
                setRfpIsDirty = true;
            }

            if (HSSDirty)
            {
               resetResult =  SetHssOperatingState(hssOpDesiredState);
               // In the Ethernet layout, after a successful write the check box is locked when
               // MonitorOnly was requested.
               if (btnConfigure.Visible)
               {
                   if (resetResult)
                       this.chkHSSEnabled.Enabled = !(hssOpDesiredState == GlobalConsts.eHSSOperatingStates.MonitorOnly);
               }
            }
            if (setRfpIsDirty)
            {
                resetResult &=  SetHssRfp(pulsePatern);
            }
            return resetResult;
        }

        /// <summary>
        /// Makes the current check box state the new baseline. The combo's initial value becomes
        /// its own text, or the INU display text when disabled.
        /// </summary>
        public void UpdateHssStateCombo()
        {
            m_isHSSEnabled = chkHSSEnabled.Checked;
            cbxHSSOperStates.updateInitialValue(
                chkHSSEnabled.Checked
                ? cbxHSSOperStates.Text : GlobalConsts.HSS_OPER_STATE_DISPLAY_INU);
        }

        /// <summary>
        /// Enables or locks editing from the link state, read-only mode and unit operation mode.
        /// The notify label is always reset first; with no LinkManager nothing else changes.
        /// </summary>
        public void SetHSSConfigurability(GlobalConsts.eUnitOperationStates opState)
        {
            try
            {
                this.lblHSSNotify.Text = "";
                this.lblHSSNotify.Visible = false;
                if (Link.LinkManager != null)
                {
                    // With a link up, the states panel is always locked and the wizard note shown.
                    // The check box is also locked in the OPERATIONAL, INSTALL_MASTER,
                    // INSTALL_SLAVE and INSTALLED_UNDEFINE states.
                    if (Link.LinkManager.LinkAvailable)
                    {
                        switch (opState)
                        {
                            case GlobalConsts.eUnitOperationStates.UNKNOWN:
                            case GlobalConsts.eUnitOperationStates.NA:
                                break;
                            case GlobalConsts.eUnitOperationStates.OPERATIONAL:
                            case GlobalConsts.eUnitOperationStates.INSTALL_MASTER:
                            case GlobalConsts.eUnitOperationStates.INSTALL_SLAVE:
                            case GlobalConsts.eUnitOperationStates.INSTALLED_UNDEFINE:
                                chkHSSEnabled.Enabled = false;
                                break;
                            case GlobalConsts.eUnitOperationStates.INSTALLED:
                                break;
                        }

                        UpdateConfigControls(false);
                        this.lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_UseWizard;
                        this.lblHSSNotify.Visible = true;

                    }
                    else
                    {

                        // Writable, no link: UNKNOWN and INSTALLED_UNDEFINE lock the panel, and
                        // OPERATIONAL and INSTALL_MASTER unlock it. INSTALL_SLAVE locks the check
                        // box, then either unlocks the panel or, when IsFCCDFSProduct is false,
                        // locks it and shows a note. NA and INSTALLED change nothing.
                        if (!Link.BLCLAdapter.ReadOnlyMode)
                        {
                            switch (opState)
                            {
                                case GlobalConsts.eUnitOperationStates.UNKNOWN:
                                case GlobalConsts.eUnitOperationStates.INSTALLED_UNDEFINE:
                                    UpdateConfigControls(false);
                                    break;
                                case GlobalConsts.eUnitOperationStates.NA:
                                    break;
                                case GlobalConsts.eUnitOperationStates.OPERATIONAL:
                                case GlobalConsts.eUnitOperationStates.INSTALL_MASTER:
                                    UpdateConfigControls(true);
                                    break;
                                case GlobalConsts.eUnitOperationStates.INSTALL_SLAVE:
                                    chkHSSEnabled.Enabled = false;
                                    if (!this._productId.IsFCCDFSProduct)
                                    {
                                        this.lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_EnableConfiguration;
                                        this.lblHSSNotify.Visible = true;
                                        pnlHssStates.Enabled = false;
                                    }
                                    else
                                    {
                                        UpdateConfigControls(true);
                                    }
                                   
                                    break;
                                case GlobalConsts.eUnitOperationStates.INSTALLED:
                                    break;
                                default:
                                    break;
                            }
                            
                        }
                        else
                        {
                            UpdateConfigControls(false);
                        }
                    }
                    // The reset control follows read-only mode. This runs only when a LinkManager
                    // exists.
                    hsctDeviceStatus.Enabled = !Link.BLCLAdapter.ReadOnlyMode;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// The panel holds the check box, the combo and the Configure button, so all three follow
        /// this flag.
        /// </summary>
        private void UpdateConfigControls(bool state)
        {
            pnlHssStates.Enabled = state;
        }

        /// <summary>
        /// Unchecked means MonitorOnly and checked means the combo selection. A null or invalid
        /// SelectedValue makes the cast throw, and MonitorOnly is returned then too.
        /// </summary>
        public GlobalConsts.eHSSOperatingStates GetHSSDesiredValue()
        {
            try
            {
                return chkHSSEnabled.Checked ? (GlobalConsts.eHSSOperatingStates)this.cbxHSSOperStates.SelectedValue : GlobalConsts.eHSSOperatingStates.MonitorOnly;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return GlobalConsts.eHSSOperatingStates.MonitorOnly;
            }
        }

        /// <summary>
        /// Asks the reflection which alerts the pending changes would cause and queues them for the
        /// site apply. With no state change, NoHSS is passed.
        /// </summary>
        public void CheckForHSSAlerts()
        {
            try
            {
                GlobalConsts.eHSSExtPulseTypes rfpStat = GlobalConsts.eHSSExtPulseTypes.eHssExtPulsNotSupported;
                GlobalConsts.eHSSOperatingStates hssOpState = GlobalConsts.eHSSOperatingStates.NoHSS;

                if (HSS2Supported && HssRfpDirty)
                {
                    rfpStat = HSSRFPStatus.RFPStatus;
                }
                if (HSSDirty || (HSS2Supported && HssRfpDirty))
                {
                    hssOpState = GetHSSDesiredValue();
                }

                List<CAlertObj> alertsList = null;
                if (_oduReflection != null)
                {
                    // The overload that takes an RFP is used only when an RFP change is pending.
                    alertsList = rfpStat == GlobalConsts.eHSSExtPulseTypes.eHssExtPulsNotSupported
                        ? _oduReflection.getHSSAlertMessages(hssOpState) : _oduReflection.getHSSAlertMessages(hssOpState, rfpStat);
                }

                // The partial-sync alert is added as a header only when at least one specific
                // alert exists.
                if (alertsList != null && alertsList.Count > 0)
                {
                    AlertsManager.AddAlert(AlertsManager.eSenders.eConfigSiteApply,
                                                   GlobalConsts.eAlertIds.eHSS_Partial_Sync);
                    AlertsManager.AddAlerts(AlertsManager.eSenders.eConfigSiteApply, alertsList);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Sets the install-mode button and menu item. It starts from GetInstallModeButtonStatus,
        /// then forces off for the normal application state, read-only mode, or a
        /// BS_OD_ING_MISMATCH link whose forward compatibility is a major best-effort case. The
        /// menu item changes only when the button is non-null and the item's Index is not -1.
        /// </summary>
        public void HandleInstallModeVisibility(ToolBarButton button, MenuItem menuItem)
        {
            try
            {
                bool bEnable = false;
                bEnable = GetInstallModeButtonStatus();

                if ((Link.LimitedStatesManager != null) && (Link.LimitedStatesManager.CheckLimitedState() == CLimitedStatesManager.eApplicationStates.eNormalApplicationState))
                {
                    bEnable = false;
                }
                if (Link.BLCLAdapter.ReadOnlyMode)
                {
                    bEnable = false;
                }
                if (bEnable && Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.BS_OD_ING_MISMATCH)
                {
                    if ((_productId.ForwardsCompatibility == CProductID.eMismatch.eLinkIsMajorBestEffort) || (_productId.ForwardsCompatibility == CProductID.eMismatch.eRequiredIsMissingMajorBestEffort))
                    {
                        bEnable = false;
                    }
                }
                if (button != null)
                {
                    button.Enabled = bEnable;
                    if ((menuItem != null) && (menuItem.Index != -1))
                    {
                        menuItem.Enabled = bEnable;
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

          /// <summary>
          /// Chooses the alert for a channel bandwidth change. The default is eCBW_Modification,
          /// and Active gives eMonitor_Changes. Client or Experimental with pulses found or
          /// qualifying gives eCbw_Unsynchronize when the RFP table marks the new value
          /// Unmonitored. Example: Client, NetworkFound, "20" Unmonitored gives eCbw_Unsynchronize.
          /// </summary>
          public GlobalConsts.eAlertIds ProvideCbwModificationMessageForHSS(string cbwString)
            {
                var result = GlobalConsts.eAlertIds.eCBW_Modification;
                try
                {
                    GlobalConsts.eHSSOperatingStates hssState = this._oduReflection.HSSState.CurrentOperatingState;
                    GlobalConsts.eHSSExtPulsesDetectionStatus hssExtPulsesDetectionStatus = this._oduReflection.HSSState.ExternalPulsesDetectionStatus;

                    if (hssState == GlobalConsts.eHSSOperatingStates.Active)
                    {
                        result = GlobalConsts.eAlertIds.eMonitor_Changes;
                    }
                    else if ((hssState == GlobalConsts.eHSSOperatingStates.Client) || (hssState == GlobalConsts.eHSSOperatingStates.Experimental))
                    {
                        if (hssExtPulsesDetectionStatus == GlobalConsts.eHSSExtPulsesDetectionStatus.MonitorFound
                            || hssExtPulsesDetectionStatus == GlobalConsts.eHSSExtPulsesDetectionStatus.NetworkFound
                            || hssExtPulsesDetectionStatus == GlobalConsts.eHSSExtPulsesDetectionStatus.NetworkQualifying)
                        {
                            // Text that is not an integer makes Convert.ToInt32 throw, and the
                            // catch returns the result chosen so far.
                            if (GlobalMethods.IsNumeric(Convert.ToInt32(cbwString)))
                            {
                                if (!IsCbWandRfpComplies(Convert.ToInt32(cbwString)))
                                {
                                    result = GlobalConsts.eAlertIds.eCbw_Unsynchronize;
                                }
                            }
                        }
                    }
                    return result;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return result;
                }
            }

        /// <summary>
        /// Detaches the check box and combo handlers, then disposes the control and its components
        /// via Dispose(true).
        /// </summary>
        public void Dispoce()
        {
            RemoveEventHandlers();
            this.Dispose(true);
        }

        /// <summary>
        /// Refreshes both device status panels from the unit, but only while Enabled is checked.
        /// </summary>
        public void UpdateMonitorControls()
        {
            if (_oduReflection == null || _oduReflection.HSSState == null)
            {
                return;
            }
            try
            {
                if (chkHSSEnabled.Checked)
                {
                    hsmDeviceStatus.UpdateMonitorData(_oduReflection.HSSState);
                    hsctDeviceStatus.UpdateMonitorData(_oduReflection.HSSState);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #region EventHandlers

        /// <summary>
        /// Binding raises SelectedIndexChanged before ValueMember is set, so empty ValueMember
        /// means not yet loaded. Selecting Active switches the RFP section to the editable table;
        /// other states show the status view.
        /// </summary>
        private void HssOperStatesSelectedIndexChangedHandler(object sender, EventArgs e)
        {
            if (!HSS2Supported || this.cbxHSSOperStates.ValueMember.Equals(string.Empty))
            {
                return;
            }
            var enableRfp = (GlobalConsts.eHSSOperatingStates)this.cbxHSSOperStates.SelectedValue == GlobalConsts.eHSSOperatingStates.Active;
            HssOpState = (GlobalConsts.eHSSOperatingStates) this.cbxHSSOperStates.SelectedValue;
            HideRfpStatus(enableRfp);
            RiceDirtyChangedEvent();
        }

        

        /// <summary>
        /// Also runs on programmatic Checked changes from UpdateOperStateValue. The RFP table is
        /// editable only when the box itself is enabled (not checked) and HSS2 is supported.
        /// </summary>
        private void HssEnabledCheckedChangedHandler(object sender, EventArgs e)
        {
            try
            {
                UpdateControlsState();
                HSSRFPStatus.EnableRFPTable = this.chkHSSEnabled.Enabled
                    && HSS2Supported;
                RiceDirtyChangedEvent();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Detaches itself, so only the first RFP selection after the warning clears it.
        /// HandleRfpCurrentEnabled attaches it again whenever the warning is shown.
        /// </summary>
        private void HssRfpChangedHandler(object sender, EventArgs e)
        {
            try
            {
                HSSRFPStatus.ChangeSelected -= HssRfpChangedHandler; 
                ClearHssNotificationLabel();
                RiceDirtyChangedEvent();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Opens the monitor window modally for the current site; using disposes it when closed.
        /// </summary>
        private void HsmDeviceStatusAdvancedButtonPressedHandler()
        {
            using (var hsmMonitorWindow = new HsmMonitorWindow(CurrentSite, CurrentSite))
            {
                hsmMonitorWindow.ShowDialog();
            }
        }

        /// <summary>
        /// Only a user click marks the tab dirty here; programmatic Checked changes go through the
        /// CheckedChanged handler instead.
        /// </summary>
        private void DisableHssButtonClickHandler(object sender, EventArgs e) 
        {
            RiceDirtyChangedEvent();
        }
            
        /// <summary>
        /// Opens the configuration dialog modally; anything but OK leaves the unit untouched. The
        /// chosen values are then read from the dialog's properties.
        /// </summary>
        private void ConfigureButtonClickHandler(object sender, EventArgs e)
        {  
            var hssConfigWindow = new frmHSSConfiguration(CurrentSite, true);
            var dr = hssConfigWindow.ShowDialog();
            hssConfigWindow.Dispose();

            if (dr != DialogResult.OK)
            {
                return;
            }

            var desiredHssOperState = hssConfigWindow.DesiredOperStateLocal;
            var desiredRfpState = hssConfigWindow.DesiredRFPState;
            var isHssOperStateDirty = hssConfigWindow.IsOperStateDirty;
            var isHssRfpDirty = hssConfigWindow.IsRFPStateDirty;
            
            var hssEthConfigData = hssConfigWindow.HssEthConfigData;

            // Ethernet settings are gated by Link.LocalProductId, not by the _productId of this
            // tab.
            if (Link.LocalProductId.HssOverTheEthernetSupported)
            {
                SetHssEhtConfig(hssEthConfigData);
            }

            // The operating state is written before the RFP. Success with MonitorOnly locks the
            // check box, and the RFP write result is not used.
            if (isHssOperStateDirty || isHssRfpDirty)
            {
                if (isHssOperStateDirty)
                {
                    var reslt = SetHssOperatingState(desiredHssOperState);
                    if (reslt)
                        this.chkHSSEnabled.Enabled = !(desiredHssOperState == GlobalConsts.eHSSOperatingStates.MonitorOnly);
                }
                if (isHssRfpDirty)
                {
                    SetHssRfp(desiredRfpState);
                }
            }
            // Reloads from the unit, so the check box and combo show what was actually written.
            UpdateOperStateValue();
        }

        /// <summary>
        /// Writes only the Ethernet fields that differ from the local unit: protocol, then domain,
        /// then VLAN, committing each with setObjData. Domain and VLAN are written only when
        /// Ethernet config is enabled. The dialog's initial data is refreshed only if every commit
        /// succeeded, so after a failure the values still differ.
        /// </summary>
        private void SetHssEhtConfig(IHssEthernetConfigData hssEthConfigData)
        {
            var configDataResult = true;
            var localSiteReflector = (CODUSiteReflection2000)Link.LocalSiteReflector;

            if (!hssEthConfigData.HssDesiredSyncProto.Equals(localSiteReflector.HSSState.DesiredSyncProto))
            {
                localSiteReflector.SetHssEthernetDesiredProtocol(hssEthConfigData.HssDesiredSyncProto);
                configDataResult &= localSiteReflector.setObjData();
            }
            
            if (hssEthConfigData.IsHssEthConfigEnabled)
            {
                if (!hssEthConfigData.DomainName.Equals(localSiteReflector.HSSState.HssDomainId))
                {
                    localSiteReflector.SetHssEthernetDomainId(hssEthConfigData.DomainName);
                    configDataResult &= localSiteReflector.setObjData();
                }
                if (hssEthConfigData.IsVlanEnabled)
                {
                    if (!hssEthConfigData.VlanId.Equals(localSiteReflector.HSSState.HssVlanId)
                        || !hssEthConfigData.VlanPriority.Equals(localSiteReflector.HSSState.HssVlanPriority))
                    {
                        localSiteReflector.SetHssEthernetVlan(hssEthConfigData.VlanId, hssEthConfigData.VlanPriority);
                        configDataResult &= localSiteReflector.setObjData();
                    }
                }
                else if (!hssEthConfigData.IsVlanEnabled && (localSiteReflector.HSSState.HssVlanId > 0 || localSiteReflector.HSSState.HssVlanPriority > 0))
                {
                    localSiteReflector.SetHssEthernetVlan(hssEthConfigData.VlanDisabledValue);
                    configDataResult &= localSiteReflector.setObjData();
                }
            }
            
            if (configDataResult)
            {
                hssEthConfigData.UpdateInitialData();
            }
        }

        #endregion

        #region privateMethods

        /// <summary>
        /// CheckedChanged also fires for programmatic changes; Click fires only for user clicks.
        /// </summary>
        private void AddEventHandlers()
        {
            this.chkHSSEnabled.CheckedChanged +=HssEnabledCheckedChangedHandler;
            this.cbxHSSOperStates.SelectedIndexChanged += HssOperStatesSelectedIndexChangedHandler;
            // The "Enabled" check box is the control that disables HSS: a user's click marks the tab dirty.
            this.chkHSSEnabled.Click += DisableHssButtonClickHandler;
        }

        /// <summary>
        /// The null checks let this run even if the child controls were never created.
        /// </summary>
        private void RemoveEventHandlers()
        {
            if(this.chkHSSEnabled != null)
            {
                this.chkHSSEnabled.CheckedChanged -=HssEnabledCheckedChangedHandler;
                this.chkHSSEnabled.Click -= DisableHssButtonClickHandler;
            }
            if (this.cbxHSSOperStates != null)
            {
                this.cbxHSSOperStates.SelectedIndexChanged -= HssOperStatesSelectedIndexChangedHandler;
            }
        }

        private void RiceDirtyChangedEvent()
        {
            if (DirtyChaged != null)
            {
                DirtyChaged(this, new EventArgs());
            }
        }

        /// <summary>
        /// Enabled shows the combo, reloads its value, the RFP section and the monitor data from
        /// the unit. Disabled shows the read-only label with INU text and hides the RFP group.
        /// Re-checking the box therefore resets the combo to the unit's state.
        /// </summary>
        private void UpdateControlsState()
        {
            this.pnlConfigOperStates.Enabled = this.chkHSSEnabled.Checked;
            if (this.chkHSSEnabled.Checked)
            {
                this.lblSiteOperState.Visible = false;
                this.cbxHSSOperStates.Visible = true;


                if (_oduReflection != null && _oduReflection.HSSState != null)
                {
                    InitOperStateValue();
                    LoadHssRfpTable();

                    hsmDeviceStatus.UpdateMonitorData(_oduReflection.HSSState);
                    hsctDeviceStatus.UpdateMonitorData(_oduReflection.HSSState);                    
                }
            }
            else
            {
                this.cbxHSSOperStates.Visible = false;
                this.lblSiteOperState.Visible = true;
                this.lblSiteOperState.Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU;
                HideHSS2(true);
            }
        }

        /// <summary>
        /// Writes the desired RFP. On success RFPStatus is assigned its own value, running its
        /// setter again. It returns false without a reflection or on an exception.
        /// </summary>
        private bool SetHssRfp(GlobalConsts.eHSSExtPulseTypes hssRfp)
        {
            try
            {
                var rfpResult = false;
                if (this._oduReflection != null)
                {
                    this._oduReflection.HSSDesiredRFPValue = hssRfp;
                    rfpResult = this._oduReflection.setObjData();
                }
                if (rfpResult)
                {
                    HSSRFPStatus.RFPStatus = HSSRFPStatus.RFPStatus;
                }
                return rfpResult;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Called from the HSCT status panel; it uses _oduReflection with no null check.
        /// </summary>
        private void SetSecondsCounterReset()
        {
            _oduReflection.SetResetAqusitionSeconds();
            _oduReflection.setObjData();
        }

        /// <summary>
        /// Returns false when HSS is unsupported. Supported but inactive, or with no reflection,
        /// counts as success with nothing written. After success while active, the combo baseline
        /// is reset.
        /// </summary>
        private bool SetHssOperatingState(GlobalConsts.eHSSOperatingStates opState)
        {
            try
            {
                var opStateResult = false;
                if (IsHssSupported)
                {
                    if (_oduReflection != null && HSSActive)
                    {
                        _oduReflection.HSSDesiredOperatingState = opState;
                        opStateResult = this._oduReflection.setObjData();
                    }
                    else
                    {
                        opStateResult = true;
                    }
                    if (opStateResult && HSSActive)
                    {
                        this.UpdateHssStateCombo();
                    }
                }
                return opStateResult;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Hides or shows the whole RFP group and its status view together.
        /// </summary>
        private void HideHSS2(Boolean hide)
        {
            try
            {
                this.grpHSSRFPStatus.Visible = !hide;
                this.HSSRFPStatus.VisibleRFPStatus = !hide;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// True selects the editable view: the RFP table and bandwidth label are shown and the
        /// status view is hidden. The group height then fits the label, the table and a 28px
        /// margin. Example: 17 + 128 + 28 = 173. False fits RFPStatusHeight plus 32.
        /// </summary>
        private void HideRfpStatus(bool hide)
        {
            try
            {
                HSSRFPStatus.VisibleRFPTable = hide;
                HSSRFPStatus.VisibleRFPStatus = !hide;
                this.lblHSSChannelBandwidth.Visible = hide;
                if (hide)
                {
                    this.grpHSSRFPStatus.Text = GlobalResource.frmHSSConfigurationTxt_grpHSSRFPStatus;
                    HandleRfpCurrentEnabled();
                    this.HSSRFPStatus.Location = new Point(6, 35);
                    this.grpHSSRFPStatus.Size = new Size(434, lblHSSChannelBandwidth.Height + HSSRFPStatus.Height + 28);
                }
                else
                {
                    this.grpHSSRFPStatus.Text = GlobalResource.frmCnfgMilRTMsg_RfpStatus;
                    // Only the "fill valid RFP" warning is cleared here; other notifications stay.
                    if (this.lblHSSNotify.Text.Trim().Equals(GlobalResource.frmCnfgMilRTMsg_FillValidRFP))
                    {
                        ClearHssNotificationLabel();
                    }
                    this.HSSRFPStatus.Location = new Point(6, 16);
                    this.grpHSSRFPStatus.Size = new Size(434, HSSRFPStatus.RFPStatusHeight + 32); 
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// When HSS2 has no current RFP enabled, shows a red error and listens for the next RFP
        /// selection to clear it.
        /// </summary>
        private void HandleRfpCurrentEnabled()
        {
            try
            {
                if (HSS2Supported && !HSSRFPStatus.IsRFPCurrentEnabled)
                {
                    lblHSSNotify.NotificatinIcon = GlobalConsts.eNotifyIcon.Error;
                    lblHSSNotify.Text = GlobalResource.frmCnfgMilRTMsg_FillValidRFP;
                    lblHSSNotify.ForeColor = Color.Red;
                    lblHSSNotify.Visible = true;
                    HSSRFPStatus.ChangeSelected += HssRfpChangedHandler;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void ClearHssNotificationLabel()
        {
            this.lblHSSNotify.NotificatinIcon = GlobalConsts.eNotifyIcon.None;
            this.lblHSSNotify.Text = string.Empty;
            this.lblHSSNotify.ForeColor = SystemColors.WindowText;
            this.lblHSSNotify.Visible = false;
        }

        /// <summary>
        /// Any community type other than MASTER_SITE is treated as slave. On failure a message box
        /// is shown and false is returned; LoadHssSettings ignores the result.
        /// </summary>
        private bool HSS2Initiate()
        {
            try
            {
                var site = _communityType == GlobalConsts.eCommunityType.MASTER_SITE ? GlobalConsts.eSites.MASTER_SITE : GlobalConsts.eSites.SLAVE_SITE;
                if (!HSSRFPStatus.InitHSSRFP(site, _productId.BRSSupported))
                {
                    MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed,
                        GlobalResource.ctlBRSConfigTxt_grpBRSSettings, MessageBoxButtons.OK,
                        MessageBoxIcon.Asterisk);
                    return false;
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Only the Active, Client and Experimental states count as enabled; MonitorOnly and every
        /// other state count as disabled.
        /// </summary>
        private bool IsHSSEnabled()
        {
            try
            {
                if (IsHssSupported && HSSActive)
                {
                    switch (_oduReflection.HSSState.CurrentOperatingState)
                    {
                        case GlobalConsts.eHSSOperatingStates.Active:
                        case GlobalConsts.eHSSOperatingStates.Client:
                        case GlobalConsts.eHSSOperatingStates.Experimental:
                            return true;
                        default:
                            return false;
                    } 
                }
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Returns NONE when HSS is inactive or the community type is neither master nor slave.
        /// </summary>
        private GlobalConsts.eSites GetOperStateSupported()
        {
            try
            {
                var site = GlobalConsts.eSites.NONE;
                if (HSSActive)
                {
                    switch (_communityType)
                    {
                        case GlobalConsts.eCommunityType.MASTER_SITE:
                            site = GlobalConsts.eSites.MASTER_SITE;
                            break;
                        case GlobalConsts.eCommunityType.SLAVE_SITE:
                            site = GlobalConsts.eSites.SLAVE_SITE;
                            break;
                    }
                }
                return site;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return GlobalConsts.eSites.NONE;
            }
        }

        /// <summary>
        /// MonitorOnly is not in the list, so a suggestion is preselected: Experimental if
        /// MonitorFound, otherwise Active. The initial value is then set to the INU display text.
        /// For other states the unit's state is selected and its own text becomes the initial
        /// value.
        /// </summary>
        private void InitOperStateValue()
        {
            try
            {
                if (_oduReflection.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.MonitorOnly)
                {
                    if (_oduReflection.HSSState.ExternalPulsesDetectionStatus ==
                        GlobalConsts.eHSSExtPulsesDetectionStatus.MonitorFound)
                    {
                        this.cbxHSSOperStates.SelectedValue = GlobalConsts.eHSSOperatingStates.Experimental;
                        cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU);
                    }
                    else
                    {
                        this.cbxHSSOperStates.SelectedValue = GlobalConsts.eHSSOperatingStates.Active;
                        cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU);
                    }
                   
                }
                else
                {
                    this.cbxHSSOperStates.SelectedValue = _oduReflection.HSSState.CurrentOperatingState;
                    cbxHSSOperStates.updateInitialValue(cbxHSSOperStates.Text);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// The RFP group is shown only for HSS2. With Active selected, the table is editable unless
        /// a link is available; other states show the status view.
        /// </summary>
        private void LoadHssRfpTable()
        {
            if (HSS2Supported)
            {
                if (!this.grpHSSRFPStatus.Visible)
                {
                    HideHSS2(false);
                }
                if ((GlobalConsts.eHSSOperatingStates)this.cbxHSSOperStates.SelectedValue == GlobalConsts.eHSSOperatingStates.Active)
                {
                    HSSRFPStatus.EnableRFPTable = Link.LinkManager == null || !Link.LinkManager.LinkAvailable;
                }
                else
                {
                    HideRfpStatus(false);
                }
            }
            else
            {
                HideHSS2(true);
            }
        }

        /// <summary>
        /// False when the RFP entry for the unit's current pulse type and the given bandwidth is
        /// Unmonitored. An exception also returns false, which ProvideCbwModificationMessageForHSS
        /// turns into eCbw_Unsynchronize.
        /// </summary>
        private bool IsCbWandRfpComplies(int cbwValue)
        {
            try
            {
                GlobalConsts.eHSSExtPulseTypes rfpType = this._oduReflection.HSSState.ExternalPulseType;
                bool result = true;
                if (this._oduReflection.HSSState.GetRFPTableValue(rfpType, cbwValue, null).EDOState == GlobalConsts.eRFPState.Unmonitored)
                {
                    result = false;
                }
                return result;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Allowed unless in read-only mode or the unit is OPERATIONAL; an exception returns true.
        /// </summary>
        private bool GetInstallModeButtonStatus()
        {
            try
            {
                var isStatus = true;
                if (Link.BLCLAdapter.ReadOnlyMode)
                {
                    isStatus = false;
                }
                else
                {
                    isStatus = DetermineUnitOperationMode() != GlobalConsts.eUnitOperationStates.OPERATIONAL;
                }
                return isStatus;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return true;
            }
        }

        /// <summary>
        /// The unit's INSTALLED mode is split into INSTALL_MASTER when this tab's community type
        /// matches the reflection's MasterCommunityType, otherwise INSTALL_SLAVE. Other modes pass
        /// through unchanged, and errors give UNKNOWN.
        /// </summary>
        private GlobalConsts.eUnitOperationStates DetermineUnitOperationMode()
        {
            GlobalConsts.eUnitOperationStates operationMode;
            try
            {
                var opLocalLink = this._oduReflection.MasterCommunityType;
                operationMode = (GlobalConsts.eUnitOperationStates)_oduReflection.OperationMode;
                switch (operationMode)
                {
                    case GlobalConsts.eUnitOperationStates.INSTALLED:
                        operationMode = _communityType == opLocalLink
                            ? GlobalConsts.eUnitOperationStates.INSTALL_MASTER
                            : GlobalConsts.eUnitOperationStates.INSTALL_SLAVE;
                        break;
                    default:
                        break;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                operationMode = GlobalConsts.eUnitOperationStates.UNKNOWN;
            }

            return operationMode;
        }

        /// <summary>
        /// Stacks the groups, each 8px below the one above. Example without Ethernet: a 68px list
        /// makes the status group 100 high at y=6, so the states group sits at 114 and the RFP
        /// group at 114 + 65 + 8 = 187.
        /// </summary>
        private void ReRenderTabItemControl(bool hssOverTheEthSupported)
        {
            this.btnConfigure.Visible = hssOverTheEthSupported;
            this.pnlConfigOperStates.Visible = !hssOverTheEthSupported;

            if (hssOverTheEthSupported)
            {
                HideRfpStatus(false);
                // Controls[0] is the status list that LoadHssSettings added, so that method must
                // run first.
                grpHSSCurrentStatus.Size = new Size(435, grpHSSCurrentStatus.Controls[0].Height + 50);
                // Active shows the HSM panel, and any other state shows the HSCT panel. Both share
                // one position, and the states group is placed below the HSCT height either way.
                var isMonitorOrActive = (GlobalConsts.eHSSOperatingStates)this.cbxHSSOperStates.SelectedValue == GlobalConsts.eHSSOperatingStates.Active;
                this.hsmDeviceStatus.Visible = isMonitorOrActive;
                this.hsctDeviceStatus.Visible = !isMonitorOrActive;
                this.hsmDeviceStatus.Location = new Point(14, grpHSSCurrentStatus.Location.Y + grpHSSCurrentStatus.Height + 8);
                this.hsctDeviceStatus.Location = new Point(14, grpHSSCurrentStatus.Location.Y + grpHSSCurrentStatus.Height + 8);
                this.grpHSSStates.Location = new Point(14, hsctDeviceStatus.Location.Y + hsctDeviceStatus.Height + 8);
            }
            else
            {
                grpHSSCurrentStatus.Size = new Size(435, grpHSSCurrentStatus.Controls[0].Height + 32);
                this.hsmDeviceStatus.Visible = false;
                this.hsctDeviceStatus.Visible = false;
                this.grpHSSStates.Location = new Point(14, grpHSSCurrentStatus.Location.Y + grpHSSCurrentStatus.Height + 8);
            }
            this.grpHSSRFPStatus.Location = new Point(14, grpHSSStates.Location.Y + grpHSSStates.Height + 8);
        }
        #endregion
    }
}
