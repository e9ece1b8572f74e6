/*
 * Shows a dialog that switches the local or remote site between VLAN tagging and VLAN membership
 * working modes. Both presenter controls sit in the same spot, and the combo selection decides
 * which one is visible. The constructor picks the site reflector, binds the combo, subscribes to
 * the site's update and failure events and raises two data requests. Replies are passed back to
 * the UI thread with BeginInvoke and fill the matching presenter. Apply writes any mode change
 * first, then saves the active presenter's dirty attributes, and closes only when that save
 * succeeds.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo
{
    /// <summary>
    /// Show VLAN configuration multi modes.
    /// </summary>
    public partial class frmVlanMultiConfiguration : FormEx
    {
        #region fields

        private readonly CODUSiteReflection2000                          _site;
        private readonly GlobalConsts.eCommunityType                     _communityType;
        private readonly eIduVlanMode                                    _initVlanMode;
        private readonly bool                                            _isReadOnlyMode;
        /// <summary>
        /// Raised by two on each AddEvents call, one for each handler it subscribes.
        /// </summary>
        private          int                                             _eventsCounter;
        /// <summary>
        /// Maps each mode to the presenter that edits it. It is built in InitializeData, so any
        /// lookup before that call throws.
        /// </summary>
        private          Dictionary<eIduVlanMode, IVlanPresentor> _vlanControls;
        private          IVlanPresentor                                  _normalModeVlan;
        private          IVlanPresentor                                  _membershipModeVlan;

        #endregion


        /// <summary>
        /// Gets the vlan mode.
        /// </summary>        
        public eIduVlanMode VlanMode
        {
            get
            {
                // The combo's ValueMember is "Mode", so SelectedValue holds the bound item's Mode.
                // The cast throws if nothing is selected.
                return (eIduVlanMode) cbxVlanMode.SelectedValue;
            }
        }

        /// <summary>
        /// Cleared after the first activation, so the initial mode is applied once and not each
        /// time the dialog regains focus.
        /// </summary>
        private bool _isFirstTime = true;
        /// <summary>
        /// Initializes a new instance of the <see cref="frmVlanMultiConfiguration"/> class.
        /// </summary>
        /// <param name="communityType">Type of the community.</param>
        /// <param name="isReadOnlyMode">if set to <c>true</c> [is read only mode].</param>
        public frmVlanMultiConfiguration(GlobalConsts.eCommunityType communityType, bool isReadOnlyMode, eIduVlanMode vlanMode)
        {
            _communityType = communityType;
            _initVlanMode = vlanMode;
            _isReadOnlyMode = isReadOnlyMode;
            _site =
                communityType == GlobalConsts.eCommunityType.LocalSite
                    ? (CODUSiteReflection2000) Link.LocalSiteReflector
                    : (CODUSiteReflection2000) Link.RemoteSiteReflector;

            // The order matters here. InitializeData builds _vlanControls, which the ForEach below
            // needs, and SendDataRequest subscribes the handlers before the requests are raised.
            InitializeComponent();
            InitializeData();
            SendDataRequest();
            _vlanControls.Values.ForEach(a =>
                {
                    a.ReadOnlyMode = _isReadOnlyMode;
                    a.SiteReflector = _site;
                });
            // Must run after _site is set, because it reads the site's HSS state.
            CheckEhssConfiguration();
        }

        /// <summary>
        /// Raises the Activated event.
        /// </summary>
        /// <param name="e">An EventArgs that contains the event data.</param>
        protected override void OnActivated(EventArgs e)
        {
            base.OnActivated(e);
            if (_isFirstTime)
            {
                // Setting SelectedValue raises SelectedIndexChanged, which shows the control that
                // matches the initial mode.
                cbxVlanMode.SelectedValue = _initVlanMode;
                _isFirstTime = false;
            }

            Text = GlobalResource.VlanConfigTitle;
        }

        /// <summary>
        /// Raises the FormClosed event.
        /// </summary>
        /// <param name="e">A FormClosedEventArgs that contains the event data.</param>
        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            // Unsubscribes once the dialog is closed, and only the constructor subscribes.
            RemoveEvents();
            base.OnFormClosed(e);
        }

        #region handlers

        private void SiteFailedGetDataHandler(GlobalConsts.eCommunityType community, GlobalConsts.eQueryStages queryStage)
        {
            if (InvokeRequired)
            {
                // Runs this same method again on the UI thread, with the same arguments.
                BeginInvoke(new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteFailedGetDataHandler), community, queryStage);
                return;
            }

            // Only these two stages close the dialog. Failures at any other stage are ignored.
            switch (queryStage)
            {
                case GlobalConsts.eQueryStages.GettPortStateConfig:
                case GlobalConsts.eQueryStages.OutgoingMPLSLink:
                    MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed, Text, MessageBoxButtons.OK);
                    RemoveEvents();
                    Close();
                    break;
            }
        }

        private void SiteDataUpdatedHandler(GlobalConsts.eQueryStages queryStage)
        {
            // Always marshals with BeginInvoke, which needs the form's window handle to exist.
            switch (queryStage)
            {
                case GlobalConsts.eQueryStages.GettPortStateConfig:
                    BeginInvoke(new Action(SetNormalVlanValues));
                    break;
                case GlobalConsts.eQueryStages.OutgoingMPLSLink:
                    BeginInvoke(new Action(SetMembershipVlanValues));
                    break;
            }
        }

        private void cbxVlanModeSelectedIndexChangedHandler(object sender, EventArgs e)
        {
            // When VLANTagging is selected the tag control is shown. Any other mode shows the
            // membership control.
            ctlVlanTag.Visible = VlanMode == eIduVlanMode.VLANTagging;
            ctlVlanMembership.Visible = !ctlVlanTag.Visible;
        }

        private void btnApplyClickHandler(object sender, EventArgs e)
        {
            // In read-only mode, OK closes the dialog without writing anything.
            if (_isReadOnlyMode)
            {
                Close();
                return;
            }
            // A validation error on the visible presenter keeps the dialog open.
            if (_vlanControls[VlanMode].IsErrorOnPage)
            {
                return;
            }


            // The mode is written only if it differs from the one passed in. The cached mode is
            // updated only when setObjData returns true. If the write fails, the attribute save
            // below still runs.
            if (_initVlanMode != VlanMode)
            {
                _site.SetIduVlanMode((int) VlanMode);
                var result = _site.setObjData();
                if (result)
                {
                    _site.UpdateIduVlanMode(VlanMode);
                }
            }

            // The dialog stays open only when the presenter is dirty and its save fails. A clean
            // presenter closes the dialog directly.
            if (_vlanControls[VlanMode].IsVlanDirty(false) && (!_vlanControls[VlanMode].SetDirtyAttrebutes()))
            {
                return;
            }

            Close();
        }

        private void btnCancelClickHandler(object sender, EventArgs e)
        {
            Close();
        }

        #endregion

        #region setdata

        private void SendDataRequest()
        {
            AddEvents();
            // Requests the working mode and tagging data for this community. Completion is
            // reported through DataUpdated or FailedGetData.
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.CODUReflWorkingModeIfNotCached, null, _communityType);
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.CODUReflTaggingModeIfNotCached, null, _communityType);
        }

        private void AddEvents()
        {
            _eventsCounter += 2;
            _site.DataUpdated += SiteDataUpdatedHandler;
            _site.FailedGetData += SiteFailedGetDataHandler;
        }

        private void RemoveEvents()
        {
            // Detaching stops callbacks into a closed form. It is called both on a load failure
            // and in OnFormClosed.
            _site.DataUpdated -= SiteDataUpdatedHandler;
            _site.FailedGetData -= SiteFailedGetDataHandler;
        }


        private void SetMembershipVlanValues()
        {
            // Fills the membership presenter from the site's membership configuration once the
            // OutgoingMPLSLink stage reports data.
            _membershipModeVlan.UpdateInternalData(_site.VlanMembershipConfig);
        }

        private void SetNormalVlanValues()
        {
            // Fills the tagging presenter once the GettPortStateConfig stage reports data.
            _normalModeVlan.UpdateInternalData(_site.VLANTaggingObj);
        }

        /// <summary>
        /// Initializes the data.
        /// </summary>
        private void InitializeData()
        {
            _membershipModeVlan = ctlVlanMembership;
            _normalModeVlan = ctlVlanTag;
            _vlanControls = new Dictionary<eIduVlanMode, IVlanPresentor>
                {
                    {eIduVlanMode.VLANTagging, _normalModeVlan},
                    {eIduVlanMode.VLANMembership, _membershipModeVlan}
                };

            // DisplayMember and ValueMember are set before DataSource, so the bound items display
            // and return the right fields.
            cbxVlanMode.DisplayMember = "DisplayValue";
            cbxVlanMode.ValueMember = "Mode";
            cbxVlanMode.DataSource = VlanModeItem.PortStatesList;
        }

        private void CheckEhssConfiguration()
        {
            // Defaults to available. It is turned off only when the supported and desired sync
            // protocols are each RSTP or MSTP and the operating state is FailoverOnRedundantCore,
            // Protected or TemporaryOff. For example, supported MSTP, state Protected and desired
            // RSTP gives false.
            _vlanControls[eIduVlanMode.VLANTagging].ProviderAvailable = true;
            if ((_site.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.RSTP)
                || (_site.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.MSTP))
            {
                if ((_site.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.FailoverOnRedundantCore)
                    || (_site.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.Protected)
                    || (_site.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.TemporaryOff))
                {
                    if ((_site.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.RSTP)
                        || (_site.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.MSTP))
                    {
                        _vlanControls[eIduVlanMode.VLANTagging].ProviderAvailable = false;
                    }
                }
            }
        }
        #endregion
    }
}
