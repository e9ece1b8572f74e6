/*
 * Edits a link's ring protection settings (link mode, four ring VLAN IDs and two timing values)
 * for both sites of the link at once. The constructor subscribes to both device reflectors and
 * asks each site for its ring data; the form is filled only when the master site's reflector
 * reports the RingParameters stage, through InitRingData, while the other site's report just
 * records that it arrived. Whichever of the two reports lands second compares both sites and sets
 * m_adjustRequired when they differ. Saving validates the entries, writes changed values (or all
 * enabled values when the sites differ) to both reflectors and pushes them to the devices;
 * cancelling while the sites differ copies the master's values onto the slave.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxBusinessLogic;

namespace BraveRo
{
    /// <summary>
    /// Enables the user to assign the device Link Ring Protection configuration parameters.
    /// </summary>
    public partial class frmRingConfiguration : FormEx
    {
        #region Data Members
        /// <summary>
        /// Holds nmRingId1 to nmRingId4 in order, so index i matches RingIds[i] and ring ID number
        /// i+1 in SetRingId; it stays null until InitRingData first runs.
        /// </summary>
        private NumericalTextBox[] m_RingVLANIds;
        /// <summary>
        /// Set once either site's RingParameters report has been handled; the second report to
        /// arrive sees it true and triggers the comparison of both sites.
        /// </summary>
        private bool m_oppositeSiteInitiated;
        /// <summary>
        /// True when the two sites' stored ring data differed; SetRingData then writes every
        /// enabled value regardless of IsDirty, and Cancel copies the master's data onto the slave.
        /// </summary>
        private bool m_adjustRequired;
        bool m_isReadOnly;
        #endregion Data Members

        #region Constructors

        public frmRingConfiguration(bool p_isReadOnly)
        {
            InitializeComponent();
            // Handlers are subscribed before the ring requests below are raised, so replies to
            // those requests reach this form.
            AddEvents();

            m_isReadOnly = p_isReadOnly;

            clbNotifyLinkMode.Text = GlobalResource.RingLinkModeTooltip;
            clbNotifierRingId.Text = GlobalResource.RingVLANIdTooltip;

            // Without a link manager no request is raised and no data update arrives, so
            // InitRingData never runs and the combo stays empty.
            if (Link.LinkManager != null)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.RequestRings, null, GlobalConsts.eCommunityType.Public_Site2);
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.RequestRings, null, GlobalConsts.eCommunityType.Public_Site1);
            }

            UIMethods.ApplyCultureToForm(this);

            // Applied here for the form as first shown; InitRingData applies it again because its
            // link mode selection re-enables fields.
            if (m_isReadOnly)
            {
                SetReadOnlyMode();
            }
        }

        #endregion Constructors

        #region Local Methods

        /// <summary>
        /// Fills the form from the master site's RingObj and snapshots each control's initial
        /// value, so IsDirty later reports only user edits; it runs on every master RingParameters
        /// update, not just once.
        /// </summary>
        private void InitRingData()
        {
            try
            {
                // Initialize ring VLAN array
                m_RingVLANIds = new NumericalTextBox[4];
                m_RingVLANIds[0] = nmRingId1;
                m_RingVLANIds[1] = nmRingId2;
                m_RingVLANIds[2] = nmRingId3;
                m_RingVLANIds[3] = nmRingId4;

                toolTip1.SetToolTip(nmRingMaxAllowedTime, GlobalResource.RingMaxTimeForProtectionTooltip);
                toolTip1.SetToolTip(nmRingMinRequiredTime, GlobalResource.RingMinTimeForRecoveryTooltip);

                // Timing values are read from the master site only; the slave's values are looked
                // at only by IsDataSameOnBothSites.
                nmRingMaxAllowedTime.Value = (decimal)Link.MasterSiteReflector.RingObj.MaxAllowedTimeFromLastRPM;
                nmRingMinRequiredTime.Value = (decimal)Link.MasterSiteReflector.RingObj.MinTimeRequiredForRecovery;

                nmRingMaxAllowedTime.UpdateInitialValue(nmRingMaxAllowedTime.Value);
                nmRingMinRequiredTime.UpdateInitialValue(nmRingMinRequiredTime.Value);

                //adding ring mode options in a combo box
                cmbLinkMode.Items.Clear();

                // Item order defines the mapping used everywhere the combo is read or set:
                // selected index i stands for eRingLinkMode value i+1.
                cmbLinkMode.Items.AddRange(new object[]
            {
                GlobalResource.RingNotPartOfRing,
                GlobalResource.RPlNonRPL, 
                GlobalResource.RingRPL
            });

                // Setting SelectedIndex raises RingLinkMode_Changed, which enables the VLAN boxes
                // for the mode and reads m_RingVLANIds, so the array must be assigned before this
                // line; for example a stored LinkMode of value 3 selects index 2, the third item.
                cmbLinkMode.SelectedIndex = (Convert.ToInt32(Link.MasterSiteReflector.RingObj.LinkMode) - 1);
                cmbLinkMode.updateInitialValue(cmbLinkMode.Text);

                // Only boxes the mode just enabled are filled; a stored 0 is shown as an empty
                // box, the same encoding SetRingData uses when it writes 0 for an empty box.
                for (int i = 0; i < 4; i++)
                {
                    if (m_RingVLANIds[i].Enabled)
                    {
                        if (Link.MasterSiteReflector.RingObj.RingIds[i] == 0)
                        {
                            m_RingVLANIds[i].Text = String.Empty;
                        }
                        else
                        {
                            m_RingVLANIds[i].Text = Link.MasterSiteReflector.RingObj.RingIds[i].ToString();
                        }
                    }

                    // Disabled boxes get a baseline as well, of whatever text RingLinkMode_Changed
                    // left in them.
                    m_RingVLANIds[i].UpdateInitialValue(m_RingVLANIds[i].Text);

                    // The tooltip states the same 1 to 4094 bounds that RingVLANId_Changed
                    // enforces.
                    toolTip1.SetToolTip(m_RingVLANIds[i], GlobalResource.frmCnfgMilRTMsg_VlanIdRange + " " + 1 + "-" + 4094);
                }

                if (m_isReadOnly)
                {
                    SetReadOnlyMode();
                }

                // If the other site already reported, compare both sites now; otherwise only mark
                // this site as arrived so the other site's report does the comparison.
                if (m_oppositeSiteInitiated)
                {
                    m_adjustRequired = !IsDataSameOnBothSites();
                }

                m_oppositeSiteInitiated = true;
            }
            catch (Exception e)
            {
                // The form is left as far as it got filled before the exception.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return;
            }
        }

        #endregion Local Methods

        #region Event Handlers

        /// <summary>
        /// Enables fields for the chosen mode: no VLAN box for NotPartOfRing, all four for
        /// RPLblockageClosd, and for RPLblockageOpen only the first box plus both timing controls.
        /// </summary>
        private void RingLinkMode_Changed(object sender, EventArgs e)
        {
            try
            {
                CRingDataObj.eRingLinkMode linkMode = (CRingDataObj.eRingLinkMode)(cmbLinkMode.SelectedIndex + 1);

                switch (linkMode)
                {
                    case CRingDataObj.eRingLinkMode.NotPartOfRing:
                        this.nmRingId1.Enabled = false;
                        this.nmRingId2.Enabled = false;
                        this.nmRingId3.Enabled = false;
                        this.nmRingId4.Enabled = false;
                        break;
                    case CRingDataObj.eRingLinkMode.RPLblockageClosd:
                        this.nmRingId1.Enabled = true;
                        this.nmRingId2.Enabled = true;
                        this.nmRingId3.Enabled = true;
                        this.nmRingId4.Enabled = true;
                        break;
                    case CRingDataObj.eRingLinkMode.RPLblockageOpen:
                        this.nmRingId1.Enabled = true;
                        this.nmRingId2.Enabled = false;
                        this.nmRingId3.Enabled = false;
                        this.nmRingId4.Enabled = false;
                        break;
                };
                // Both timing values apply only to RPLblockageOpen.
                nmRingMaxAllowedTime.Enabled = (linkMode == CRingDataObj.eRingLinkMode.RPLblockageOpen);
                nmRingMinRequiredTime.Enabled = (linkMode == CRingDataObj.eRingLinkMode.RPLblockageOpen);

                // Enabled is set above before Text changes here, so Numeric_ValueChanged, which
                // refills an empty enabled control with its Minimum, leaves the blanked disabled
                // controls empty; re-enabling shows the current Value again.
                if (linkMode == CRingDataObj.eRingLinkMode.RPLblockageOpen)
                {
                    nmRingMaxAllowedTime.Text = nmRingMaxAllowedTime.Value.ToString();
                    nmRingMinRequiredTime.Text = nmRingMinRequiredTime.Value.ToString();
                }
                else
                {
                    nmRingMaxAllowedTime.Text = string.Empty;
                    nmRingMinRequiredTime.Text = string.Empty;
                }

                // When the selection is back at its initial value, the master's stored IDs are
                // reloaded and rebaselined; after a real change all four boxes are cleared, so the
                // user must enter IDs for the new mode.
                if (!cmbLinkMode.IsDirty)
                {
                    for (int i = 0; i < 4; i++)
                    {
                        if (m_RingVLANIds[i].Enabled && Link.MasterSiteReflector.RingObj.RingIds[i] != 0){
                            m_RingVLANIds[i].Text = Link.MasterSiteReflector.RingObj.RingIds[i].ToString();
                        }
                        else{
                            m_RingVLANIds[i].Text = String.Empty;
                        }

                        m_RingVLANIds[i].UpdateInitialValue(m_RingVLANIds[i].Text);
                    }
                }
                else{
                    nmRingId1.Text = String.Empty;
                    nmRingId2.Text = String.Empty;
                    nmRingId3.Text = String.Empty;
                    nmRingId4.Text = String.Empty;
                }
            }
            catch (Exception exp){
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Clamps a typed VLAN ID into 1 to 4094; an empty box stays empty, since empty is how an
        /// ID of 0 is represented. With the box's four-digit limit a user can type 9999, which
        /// becomes 4094, and typing 0 becomes 1.
        /// </summary>
        private void RingVLANId_Changed(object sender, EventArgs e)
        {
            NumericalTextBox ringVLANObj = (NumericalTextBox)sender;

            if (!ringVLANObj.Text.Equals(String.Empty) && Convert.ToInt32(ringVLANObj.Text) > 4094)
            {
                ringVLANObj.Text = 4094.ToString();
            }

            if (!ringVLANObj.Text.Equals(String.Empty) && Convert.ToInt32(ringVLANObj.Text) < 1)
            {
                ringVLANObj.Text = 1.ToString();
            }
        }

        /// <summary>
        /// Handles TextChanged of both timing controls: text above Maximum is replaced by Maximum,
        /// so 6000 in the msec control (Maximum 5000) becomes 5000, and emptied text in an enabled
        /// control is refilled with Minimum. Text below Minimum is not changed here.
        /// </summary>
        private void Numeric_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                CNumericUpDown Numeric = (CNumericUpDown)sender;

                if (Numeric == null)
                {
                    return;
                }

                decimal numericValue = 0;

                if (!String.IsNullOrEmpty(Numeric.Text))
                {
                    numericValue = Convert.ToDecimal(Numeric.Text);

                    if (numericValue > Numeric.Maximum)
                    {
                        numericValue = Numeric.Maximum;
                        Numeric.Text = numericValue.ToString();
                    }
                }
                else
                { 
                     // A disabled control is left empty, which lets RingLinkMode_Changed blank the
                     // timing controls for modes that don't use them.
                     if (Numeric.Text != null && Numeric.Enabled) 
                     {
                         Numeric.Text = Numeric.Minimum.ToString();
                     }
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// The form closes only once the data is both valid and written; a failed write keeps it
        /// open with the user's entries intact.
        /// </summary>
        private void btSave_Click(object sender, EventArgs e)
        {
            if (!ValidateRingData())
            {
                return;
            }

            if (SetRingData())
            {
                Close();
            }
            else
            {
                MessageBox.Show(GlobalResource.RingFailedToSet,GlobalResource.CPagePanelServicesRingProtection, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        /// <summary>
        /// Cancel drops the user's edits, but when the sites differ it still writes the master's
        /// ring data to the slave device before closing.
        /// </summary>
        private void btCancel_Click(object sender, EventArgs e)
        {
            if (m_adjustRequired)
            {
                AdjustRingData();
            }

            Close();
        }

        #endregion Event Handlers

        #region Local Methods

        /// <summary>
        /// Calling RemoveEvents first keeps repeated calls from subscribing twice; Dispose also
        /// calls RemoveEvents so the reflectors stop calling into a disposed form.
        /// </summary>
        private void AddEvents()
        {
            try
            {
                RemoveEvents();

                if (Link.LinkManager != null)
                {
                    // Local and remote updates go to separate handlers because each checks against
                    // a different master community; failures from both share one handler.
                    Link.LocalDeviceReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                    Link.RemoteDeviceReflector.DataUpdated += new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
                    Link.LocalDeviceReflector.FailedGetData += new Action<GlobalConsts.eCommunityType,GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                    Link.RemoteDeviceReflector.FailedGetData += new Action<GlobalConsts.eCommunityType,GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

        }

        /// <summary>
        /// Removing with a new delegate instance detaches an equal delegate (same target and
        /// method); it does nothing when that handler is not subscribed.
        /// </summary>
        private void RemoveEvents()
        {
            try
            {
                if (Link.LinkManager != null)
                {
                    Link.LocalDeviceReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(LocalSiteReflector_DataUpdated);
                    Link.RemoteDeviceReflector.DataUpdated -= new CDeviceReflection.DataUpdatedEventHandler(RemoteSiteReflector_DataUpdated);
                    Link.LocalDeviceReflector.FailedGetData -= new Action<GlobalConsts.eCommunityType,GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                    Link.RemoteDeviceReflector.FailedGetData -= new Action<GlobalConsts.eCommunityType,GlobalConsts.eQueryStages>(SiteReflector_FailedGetData);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Disables only controls of the given type inside each group box, plus the OK button;
        /// Cancel stays usable so the form can still be closed.
        /// </summary>
        private void SetReadOnlyMode()
        {
            UIMethods.DisableControls(grpRingAdvanced, typeof(CNumericUpDown));
            UIMethods.DisableControls(grLinkMode, typeof(CComboBox));
            UIMethods.DisableControls(grRingID, typeof(NumericalTextBox));

            btSave.Enabled = false;
        }

        /// <summary>
        /// BeginInvoke re-posts the call onto the UI thread and returns at once; only a failure in
        /// the RingParameters stage, from either site, shows a message and closes the form.
        /// </summary>
        private void SiteReflector_FailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new SiteReflectorFailedHandler(SiteReflector_FailedGetData), 
                    new object[] { p_communityType, p_queryStage });
                
                return;
            }

            if (p_queryStage != GlobalConsts.eQueryStages.RingParameters)
            {
                return;
            }

            MessageBox.Show(GlobalResource.RINGGetOperationFailed, this.Text);
            Close();
        }

        /// <summary>
        /// When the master community is Public_Site1 this local update loads the form; otherwise it
        /// counts as the opposite site's arrival.
        /// </summary>
        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new SiteReflectorHandler(LocalSiteReflector_DataUpdated), new object[] { p_queryStage });
                return;
            }

            if (p_queryStage != GlobalConsts.eQueryStages.RingParameters)
            {
                return;
            }

            if (Link.MasterSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.Public_Site1)
            {
                InitRingData();
            }
            else
            { 
                if (m_oppositeSiteInitiated)
                {
                    m_adjustRequired = !IsDataSameOnBothSites();
                }

                m_oppositeSiteInitiated = true;
            }
        }

        /// <summary>
        /// Mirror of LocalSiteReflector_DataUpdated: the remote update loads the form when the
        /// master community is Public_Site2 and otherwise counts as the opposite site's arrival.
        /// </summary>
        private void RemoteSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new SiteReflectorHandler(RemoteSiteReflector_DataUpdated), new object[] { p_queryStage });
                return;
            }

            if (p_queryStage != GlobalConsts.eQueryStages.RingParameters)
            {
                return;
            }

            if (Link.MasterSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.Public_Site2)
            {
                InitRingData();
            }
            else
            {
                if (m_oppositeSiteInitiated)
                {
                    m_adjustRequired = !IsDataSameOnBothSites();
                }

                m_oppositeSiteInitiated = true;
            }
        }


        /// <summary>
        /// The HUB check applies only when the link mode itself was changed, so an unchanged mode
        /// can be saved without both sites in HUB bridge mode. NotPartOfRing has no checks; closed
        /// blockage needs at least one of the four IDs and open blockage needs the first, the only
        /// box enabled in that mode.
        /// </summary>
        private bool ValidateRingData()
        {
            try
            {
                CRingDataObj.eRingLinkMode ringMode = (CRingDataObj.eRingLinkMode)(cmbLinkMode.SelectedIndex + 1);

                switch (ringMode)
                {
                    case CRingDataObj.eRingLinkMode.RPLblockageClosd:
                        {
                            if (cmbLinkMode.IsDirty && !IsHUBMode)
                            {
                                MessageBox.Show(GlobalResource.RingMustBeHubMode,GlobalResource.CPagePanelServicesRingProtection, MessageBoxButtons.OK, MessageBoxIcon.Error);
                                return false;
                            }

                            bool ringIdsAreEmpty = true;
                            
                            for (int i = 0; i < 4; i++)
                            {
                                if (!m_RingVLANIds[i].Text.Equals(String.Empty))
                                {
                                    ringIdsAreEmpty = false;
                                    break;
                                }
                            }

                            if (ringIdsAreEmpty)
                            {
                                MessageBox.Show(GlobalResource.RingMustBeAtLeastOne, GlobalResource.CPagePanelServicesRingProtection, MessageBoxButtons.OK, MessageBoxIcon.Error);
                                return false;
                            }
                        }
                        break;
                    case CRingDataObj.eRingLinkMode.RPLblockageOpen:
                        {
                            if (cmbLinkMode.IsDirty && !IsHUBMode)
                            {
                                MessageBox.Show(GlobalResource.RingMustBeHubMode, GlobalResource.CPagePanelServicesRingProtection, MessageBoxButtons.OK, MessageBoxIcon.Error);
                                return false;
                            }

                            if (this.m_RingVLANIds[0].Text.Equals(String.Empty)) 
                            {
                               MessageBox.Show(GlobalResource.RingVLANIdIsMandatory, GlobalResource.CPagePanelServicesRingProtection, MessageBoxButtons.OK, MessageBoxIcon.Error);
                               return false;

                            }
                        }
                        break;
                }

                return true;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Writes each changed field to both the local and remote reflectors with the same value,
        /// then pushes the slave before the master; when m_adjustRequired is set every enabled
        /// field is written so both sites receive identical values.
        /// </summary>
        private bool SetRingData()
        {
            try
            {
                bool retVal = false;
                bool anyChanged = false;

                if (cmbLinkMode.IsDirty || m_adjustRequired)
                {
                    Link.LocalSiteReflector.RingLinkMode = (CRingDataObj.eRingLinkMode)(cmbLinkMode.SelectedIndex + 1);
                    Link.RemoteSiteReflector.RingLinkMode = (CRingDataObj.eRingLinkMode)(cmbLinkMode.SelectedIndex + 1);

                    anyChanged = true;
                }

                int[] RingIds = new int[4];

                for (int i = 0; i < 4; i++)
                {
                    // An empty box is written as 0, the value InitRingData shows as empty.
                    if (RingVLANIds[i].Text.Equals(String.Empty))
                    {
                        RingIds[i] = 0;
                    }
                    else
                    {
                        RingIds[i] = Convert.ToInt32(RingVLANIds[i].Text);
                    }

                    if (RingVLANIds[i].IsDirty || m_adjustRequired)
                    {
                        Link.LocalSiteReflector.SetRingId(i + 1, RingIds[i]);
                        Link.RemoteSiteReflector.SetRingId(i + 1, RingIds[i]);

                        anyChanged = true;
                    }
                }

                // Timing values are written only while their controls are enabled, that is in
                // RPLblockageOpen, even when m_adjustRequired is set.
                if (nmRingMaxAllowedTime.Enabled)
                {
                    if (nmRingMaxAllowedTime.IsDirty || m_adjustRequired)
                    {
                        Link.LocalSiteReflector.RingMaxAllowedTimeFromLastRPM = Convert.ToInt32(nmRingMaxAllowedTime.Value);
                        Link.RemoteSiteReflector.RingMaxAllowedTimeFromLastRPM = Convert.ToInt32(nmRingMaxAllowedTime.Value);
                        anyChanged = true;
                    }
                }

                if (nmRingMinRequiredTime.Enabled)
                {
                    if (nmRingMinRequiredTime.IsDirty || m_adjustRequired) 
                    {
                        int ringMinValue = Convert.ToInt32(nmRingMinRequiredTime.Value);
                        Link.LocalSiteReflector.RingMinRequiredTimeForRecovery = ringMinValue;
                        Link.RemoteSiteReflector.RingMinRequiredTimeForRecovery = ringMinValue;

                        anyChanged = true;
                    }
                }

                // The &= operator evaluates its right side regardless, so the master is still
                // written when the slave write fails; the result is true only if both succeed.
                if (anyChanged)
                {
                    retVal = Link.SlaveSiteReflector.setObjData();
                    retVal &= Link.MasterSiteReflector.setObjData();
                }
                else
                {
                    // Nothing changed, so success is reported without contacting either device and
                    // the baselines stay as they are.
                    retVal = true;
                    return retVal;
                }

                if (retVal)
                {
                    // Rebaselining clears IsDirty on every control, so a later save in the same
                    // form sends only newer edits.
                    UpdateInitialRingData();
                }

                return retVal;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Copies the master's RingObj values into the slave reflector and writes only the slave;
        /// the result of setObjData is not checked and exceptions are only logged.
        /// </summary>
        private void AdjustRingData()
        {
            try
            {
                Link.SlaveSiteReflector.RingLinkMode = Link.MasterSiteReflector.RingObj.LinkMode;

                for (int i = 0; i < 4; i++)
                {
                    Link.SlaveSiteReflector.SetRingId(i + 1, Link.MasterSiteReflector.RingObj.RingIds[i]);
                }

                Link.SlaveSiteReflector.RingMaxAllowedTimeFromLastRPM = Link.MasterSiteReflector.RingObj.MaxAllowedTimeFromLastRPM;
                Link.SlaveSiteReflector.RingMinRequiredTimeForRecovery = Link.MasterSiteReflector.RingObj.MinTimeRequiredForRecovery;

                Link.SlaveSiteReflector.setObjData();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Makes the current control contents the new baseline for IsDirty; the combo baseline is
        /// its text, not its index.
        /// </summary>
        internal void UpdateInitialRingData()
        {
            cmbLinkMode.updateInitialValue(cmbLinkMode.Text);
            nmRingId1.UpdateInitialValue(nmRingId1.Text);
            nmRingId2.UpdateInitialValue(nmRingId2.Text);
            nmRingId3.UpdateInitialValue(nmRingId3.Text);
            nmRingId4.UpdateInitialValue(nmRingId4.Text);
            nmRingMinRequiredTime.UpdateInitialValue(nmRingMinRequiredTime.Value);
            nmRingMaxAllowedTime.UpdateInitialValue(nmRingMaxAllowedTime.Value);
        }

        #endregion Local Methods

        #region Properties

        /// <summary>
        /// Null until InitRingData first runs.
        /// </summary>
        internal NumericalTextBox[] RingVLANIds
        {
            get { return m_RingVLANIds; }
        }

        /// <summary>
        /// True only when both sites report the HUB bridge mode; any other mode on either site
        /// gives false.
        /// </summary>
        private bool IsHUBMode
        {
            get
            {
                if ((Link.LocalSiteReflector.HubBridgeMode == GlobalConsts.eOduBridgeMode.HUB) && (Link.RemoteSiteReflector.HubBridgeMode == GlobalConsts.eOduBridgeMode.HUB))
                {
                    return true;
                }

                return false;
            }
        }

        /// <summary>
        /// Indicates if both opposite sites contain same data of ring link mode, vlan ids, 
        /// max and min time ring 
        /// </summary>
        /// <returns>True - when both opposite sites contain same data</returns>
        private bool IsDataSameOnBothSites()
        {
            // Compares the two reflectors' RingObj values, not the form's controls; any single
            // difference, including any one of the four IDs, returns false.
            if (Link.LocalSiteReflector.RingObj.MaxAllowedTimeFromLastRPM != Link.RemoteSiteReflector.RingObj.MaxAllowedTimeFromLastRPM)
            {
                return false;
            }

            if (Link.LocalSiteReflector.RingObj.MinTimeRequiredForRecovery != Link.RemoteSiteReflector.RingObj.MinTimeRequiredForRecovery)
            {
                return false;
            }

            if (Link.LocalSiteReflector.RingObj.LinkMode != Link.RemoteSiteReflector.RingObj.LinkMode)
            {
                return false;
            }

            for (int index = 0; index < 4; index++)
            {
                if (Link.LocalSiteReflector.RingObj.RingIds[index] != Link.RemoteSiteReflector.RingObj.RingIds[index])
                {
                    return false;
                }
            }

            return true;
        }

        #endregion Properties

        /// <summary>
        /// Labels and notify labels route clicks here so the clicked control takes focus.
        /// </summary>
        private void Control_MouseClick(object sender, MouseEventArgs e)
        {
            ((sender as Control)).Focus();
        }
    }
}
