/*
 * Loads the VLAN ingress and egress settings of the local or remote ODU site, lets the user edit
 * them, validates them and writes the changed parts back. The constructor picks the site
 * reflector, subscribes to its DataUpdated and FailedGetData events and raises a business-logic
 * request. When the VLAN stage arrives, the handler takes a snapshot of the configuration and
 * binds the two mode combos on the UI thread. Their selection handlers then enable and fill either
 * the egress tag boxes or the eight filter boxes. On save, the form validates the input and
 * rejects incompatible mode pairs. It then calls SetDirtyParameters once as a dry run to detect
 * changes and, after the user confirms, a second time to push them to the site.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

using WmuxBusinessLogic;
using WmuxCommonCS;

using GlobalResource = WmuxCommonCS.GlobalResource;

namespace BraveRo
{
    public partial class frmOduVlanConfiguration : FormEx
    {
        /// <summary>
        /// Bounds the loops in UpdtaeFilterValues and IsFilterIdEmpty and equals the number of
        /// boxes in _filterTextList. UpdtaeFilterValues also reads IngressFilter[0..7], so that
        /// array must hold at least this many entries.
        /// </summary>
        private const int MAX_NUMBER_OF_FILTERS = 8;
        /// <summary>
        /// In read-only mode the combos and boxes are disabled, and saving closes the form without
        /// writing anything.
        /// </summary>
        private readonly bool _isReadOnlyMode;
        /// <summary>
        /// Chosen once in the constructor; every event subscription and every setter call goes
        /// through this reflector.
        /// </summary>
        private readonly CODUSiteReflection2000 _site;
        private readonly GlobalConsts.eCommunityType _communityType;
        /// <summary>
        /// Snapshot taken when the VLAN data arrives. It stays null until then and is the baseline
        /// that SetDirtyParameters compares the edited values against.
        /// </summary>
        private COduPortVlanConfig _oduVlanConfiguration;

        /// <summary>
        /// The list order matches the IngressFilter index order: index 0 is m_FilterVID1 and index
        /// 7 is m_FilterVID8. Loading, comparing and saving all rely on this positional match.
        /// </summary>
        private readonly List<NumericalTextBox> _filterTextList;

        /// <summary>
        /// Cached egress values. The same two egress boxes show the Tag pair in UnTagAll mode and
        /// the Provider pair in MasterConfig mode, and switching mode reloads the boxes from these
        /// caches, so values typed under one mode are dropped.
        /// </summary>
        public int ProviderVlanId { get; set; }
        public int ProviderPriority { get; set; }
        public int TagVlanId { get; set; }
        public int TagPriority { get; set; }

        /// <summary>
        /// The cast works because SetOduVlanValues sets ValueMember to "Mode", so SelectedValue is
        /// the mode of the bound item rather than the item itself.
        /// </summary>
        public GlobalConsts.eOduVlanIngressMode IngressPortValue
        {
            get { return (GlobalConsts.eOduVlanIngressMode)cbxIngressPort.SelectedValue; }
        }

        public GlobalConsts.eOduVlanEgressMode EgressPortValue
        {
            get { return (GlobalConsts.eOduVlanEgressMode)cbxEgressPort.SelectedValue; }
        }

        /// <summary>
        /// The events are subscribed before SendDataRequest so that the asynchronous reply has a
        /// listener. FormClosed unsubscribes again, however the form is closed.
        /// </summary>
        public frmOduVlanConfiguration(GlobalConsts.eCommunityType communityType, bool isReadOnlyMode)
        {
            _communityType = communityType;
            _isReadOnlyMode = isReadOnlyMode;
            // Only LCT_Local selects the local reflector; every other community type uses the
            // remote one.
            _site = communityType == GlobalConsts.eCommunityType.LCT_Local ? (CODUSiteReflection2000)Link.LocalSiteReflector : (CODUSiteReflection2000)Link.RemoteSiteReflector;
            InitializeComponent();

            AddEvents();
            FormClosed += (sender, e) => RemoveEvents();
            SendDataRequest();

            _filterTextList = new List<NumericalTextBox>
                                  {
                                      m_FilterVID1,
                                      m_FilterVID2,
                                      m_FilterVID3,
                                      m_FilterVID4, 
                                      m_FilterVID5,
                                      m_FilterVID6, 
                                      m_FilterVID7, 
                                      m_FilterVID8,
                                  };

            Text = GlobalResource.VlanConfigTitleOdu;
            lblNotification.Text = GlobalResource.OduVlanApplyNotificationLable;
        }

        /// <summary>
        /// Reacts only to a failure of the OduConfigurationAndStatus stage, the same stage that
        /// SendDataRequest raises. When called off the UI thread it re-posts itself with
        /// BeginInvoke, then shows the load error, unsubscribes and closes the form.
        /// </summary>
        private void SiteFailedGetDataHandler(GlobalConsts.eCommunityType community, GlobalConsts.eQueryStages queryStage)
        {
            if (queryStage != GlobalConsts.eQueryStages.OduConfigurationAndStatus) { return; }

            if (InvokeRequired)
            {
                BeginInvoke(new Action<GlobalConsts.eCommunityType, GlobalConsts.eQueryStages>(SiteFailedGetDataHandler), community, queryStage);
                return;
            }

            MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed, Text, MessageBoxButtons.OK);

            RemoveEvents();
            Close();
        }

        /// <summary>
        /// Acts only on the OduVlanConfiguration stage. It unsubscribes first, so later updates no
        /// longer reach this form. The snapshot is read on the calling thread, and only the control
        /// work is marshalled to the UI thread.
        /// </summary>
        private void SiteDataUpdatedHandler(GlobalConsts.eQueryStages queryStage)
        {
            if (queryStage == GlobalConsts.eQueryStages.OduVlanConfiguration)
            {
                RemoveEvents();
                _oduVlanConfiguration = _site.OduVlanconfigurations;
                if (InvokeRequired)
                {
                    BeginInvoke(new MethodInvoker(SetOduVlanValues));
                }
                else
                {
                    SetOduVlanValues();
                }
            }
        }

        /// <summary>
        /// Transparent and any mode not listed clear and disable the egress boxes. UnTagAll fills
        /// them from the Tag cache, and MasterConfig fills them from the Provider cache.
        /// </summary>
        private void cbxEgressPortSelectedIndexChangedHandler(object sender, EventArgs e)
        {
            var item = ((ComboBox)sender).SelectedItem as EgressPortItem;
            if (item == null) { return; }

            switch (item.Mode)
            {
                case GlobalConsts.eOduVlanEgressMode.Transparent:
                    CloseEgressFields();
                    break;
                case GlobalConsts.eOduVlanEgressMode.UnTagAll:
                    UpdateTagValues();
                    break;
                case GlobalConsts.eOduVlanEgressMode.MasterConfig:
                    UdateProviderTagValues();
                    break;
                default:
                    CloseEgressFields();
                    break;
            }
        }

        /// <summary>
        /// Only UnTagFilteredVid enables and fills the filter boxes; every other ingress mode
        /// clears and disables all eight.
        /// </summary>
        private void cbxIngressPortSelectedIndexChangedHandler(object sender, EventArgs e)
        {
            var item = ((ComboBox)sender).SelectedItem as IngressPortItem;
            if (item == null) { return; }

            if (item.Mode == GlobalConsts.eOduVlanIngressMode.UnTagFilteredVid)
            {
                UpdtaeFilterValues();
            }
            else
            {
                CloseFiltersFields();
            }
        }

        /// <summary>
        /// Each check that fails sets one error and returns, so the form stays open and only the
        /// first problem is shown. Errors from the previous attempt are cleared first so they do
        /// not linger.
        /// </summary>
        private void btSaveClickHandler(object sender, EventArgs e)
        {
            ClearAllErrors();
            
            // The egress boxes are checked only in the two modes that use them. For Transparent
            // they are empty and disabled.
            if (EgressPortValue == GlobalConsts.eOduVlanEgressMode.UnTagAll || EgressPortValue == GlobalConsts.eOduVlanEgressMode.MasterConfig)
            {
                if (m_EgressVLANId.Text.Equals(string.Empty)) // Mandatory Field VLAN Id Egress
                {
                    errorProvider.SetError(m_EgressVLANId, GlobalResource.VLANIdMandatory);
                    return;
                }

                if (m_EgressVLANPriority.Text.Equals(string.Empty)) // Mandatory Field VLAN Priority Egress
                {
                    errorProvider.SetError(m_EgressVLANPriority, GlobalResource.VLANPriorityMandatory);
                    return;
                }

                // The saved range is 2 to 4094, while VlanIdValueChangedHandler only clamps to 1.
                // For example, an ID of 1 is accepted while typing but rejected here.
                if (m_EgressVLANId.Value < 2 || m_EgressVLANId.Value > 4094) //vlan_id range
                {
                    errorProvider.SetError(m_EgressVLANId, GlobalResource.frmCnfgMilRTMsg_VlanIdRange + " " + 2 + "-" + 4094);
                    return;
                }

                if (m_EgressVLANPriority.Value < 0 || m_EgressVLANPriority.Value > 7) //vlan_priority range
                {
                    errorProvider.SetError(m_EgressVLANPriority, GlobalResource.frmCnfgMilRTMsg_VlanPriorityRange + " " + 0 + "-" + 7);
                    return;
                }

                // The HSS sync checks apply only while HSS is connected, operational or marked for
                // recovery. In any other HSS state these egress settings pass.
                if (_site.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.HssStConnected || 
                    _site.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.HssStOperational ||
                    _site.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.HssStMarkForRecovery)
                {
                    // MasterConfig is refused whenever the desired sync protocol is ESMC or
                    // Quantum. UnTagAll is refused for those protocols only when HssVlanId is
                    // above zero.
                    if (EgressPortValue == GlobalConsts.eOduVlanEgressMode.MasterConfig)
                    {
                        if (_site.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.HssP3ESMC || 
                            _site.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.HssP3Quantum)
                        {
                            errorProvider.SetError(m_EgressVLANId, GlobalResource.EhssNotWorkWithVlanProvider);
                            return;
                        }
                    }

                    if (EgressPortValue == GlobalConsts.eOduVlanEgressMode.UnTagAll) 
                    {
                        if (_site.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.HssP3ESMC || 
                            _site.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.HssP3Quantum)
                        {
                            if (_site.HSSState.HssVlanId > 0)
                            {
                                errorProvider.SetError(m_EgressVLANId, GlobalResource.VlanNotWorkWithEhss);
                                return;
                            }
                        }
                    }
                }
            }
            // Filter mode needs at least one nonzero box, checked first, and all boxes must be in
            // range and free of duplicates.
            if (IngressPortValue == GlobalConsts.eOduVlanIngressMode.UnTagFilteredVid)
            {
                if (IsFilterIdEmpty())
                {
                    return;
                }
                if (!IsFilterValuesValid())
                {
                    return;
                }                                
            }

            string message = string.Empty;
            // MasterConfig egress is incompatible with both TransparentAllowVlans and
            // UnTagFilteredVid ingress. The two conditions cannot both hold, so at most one
            // message is built.
            if (IngressPortValue == GlobalConsts.eOduVlanIngressMode.TransparentAllowVlans &&
                EgressPortValue == GlobalConsts.eOduVlanEgressMode.MasterConfig)
            {
                message = string.Format(GlobalResource.OduVlanIncompatibleModes, GlobalResource.VLANUnTagAllEgress,
                                        GlobalResource.VLANProviderTagging);                
            }
            if (IngressPortValue == GlobalConsts.eOduVlanIngressMode.UnTagFilteredVid &&
                EgressPortValue == GlobalConsts.eOduVlanEgressMode.MasterConfig)           
            {
                message = string.Format(GlobalResource.OduVlanIncompatibleModes, GlobalResource.VLANUnTagFilteredVIDs,
                                        GlobalResource.VLANProviderTagging);
            }
            if (!string.IsNullOrEmpty(message))
            {
                MessageBox.Show(message, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                return;
            }
            // A dry run with false only detects changes. If nothing differs from the snapshot, the
            // form closes without a prompt. Answering No keeps the form open; Yes runs the real
            // write.
            if (!_isReadOnlyMode)
            {
                if (SetDirtyParameters(false))
                {
                    if (MessageBox.Show(GlobalResource.OduVlanApplyWarning, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    {
                        return;
                    }
                    SetDirtyParameters(true);                    
                }
            }
            // Close raises FormClosed, which calls RemoveEvents once more.
            Close();
        }

        /// <summary>
        /// The filter error is anchored on the label, not on a single box, because it may concern
        /// several boxes at once.
        /// </summary>
        private void ClearAllErrors()
        {
            errorProvider.SetError(m_EgressVLANId,string.Empty);
            errorProvider.SetError(m_EgressVLANPriority, string.Empty);
            errorProvider.SetError(lblFilterVlanIds, string.Empty);
        }

        /// <summary>
        /// Clamps each filter box to 1..4094 as the user types: 5000 becomes 4094 and 0 becomes 1.
        /// Empty text is left alone.
        /// </summary>
        private void FilterValueChangedHendler(object sender, EventArgs e)
        {
            var textbox = sender as NumericalTextBox;
            if (textbox == null) { return; }

            if (!textbox.Text.Equals(string.Empty) && Convert.ToInt32(textbox.Text) > 4094)
            {
                textbox.Value = 4094;
            }
            if (!textbox.Text.Equals(string.Empty) && Convert.ToInt32(textbox.Text) < 1)
            {
                textbox.Value = 1;

            }
        }

        /// <summary>
        /// Clamps the egress VLAN ID to 1..4094. The stricter lower bound of 2 is enforced only on
        /// save.
        /// </summary>
        private void VlanIdValueChangedHandler(object sender, EventArgs e)
        {
            var textbox = sender as NumericalTextBox;
            if (textbox == null) { return; }

            if (!textbox.Text.Equals(string.Empty) && Convert.ToInt32(textbox.Text) > 4094)
            {
                textbox.Value = 4094;
            }
            if (!textbox.Text.Equals(string.Empty) && Convert.ToInt32(textbox.Text) < 1)
            {
                textbox.Value = 1;

            }
        }

        /// <summary>
        /// Clamps the priority to 0..7. Together with MaxLength 1, this means a typed 8 or 9
        /// becomes 7.
        /// </summary>
        private void VlanPriorityValueChangedHandler(object sender, EventArgs e)
        {
            var textbox = sender as NumericalTextBox;
            if (textbox == null) { return; }

            if (!textbox.Text.Equals(string.Empty) && Convert.ToInt32(textbox.Text) > 7)
            {
                textbox.Value = 7;
            }

            if (!textbox.Text.Equals(string.Empty) && Convert.ToInt32(textbox.Text) < 0)
            {
                textbox.Value = 0;
            }
        }

        #region PrivateMethods

        private void AddEvents()
        {
            _site.DataUpdated += SiteDataUpdatedHandler;
            _site.FailedGetData += SiteFailedGetDataHandler;
        }

        /// <summary>
        /// Can run more than once: after data arrives, on a load failure and again on FormClosed.
        /// </summary>
        private void RemoveEvents()
        {
            _site.DataUpdated -= SiteDataUpdatedHandler;
            _site.FailedGetData -= SiteFailedGetDataHandler;
        }

        /// <summary>
        /// Fires the request with a null payload for this form's community. The answer comes back
        /// asynchronously through DataUpdated or FailedGetData.
        /// </summary>
        private void SendDataRequest()
        {
            WmuxBusinessLogic.Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.OduConfigurationAndStatus, null, _communityType);
        }

        /// <summary>
        /// DisplayMember and ValueMember are set before DataSource so that SelectedValue yields the
        /// Mode. Any exception is logged and leaves the form partly filled.
        /// </summary>
        private void SetOduVlanValues()
        {
            try
            {
                cbxEgressPort.DisplayMember = "DisplayValue";
                cbxEgressPort.ValueMember = "Mode";
                cbxEgressPort.DataSource = EgressPortItem.PortStatesList;

                cbxIngressPort.DisplayMember = "DisplayValue";
                cbxIngressPort.ValueMember = "Mode";
                cbxIngressPort.DataSource = IngressPortItem.PortStatesList;

                // The caches are filled before SelectedValue is set, because setting it raises
                // SelectedIndexChanged, whose handlers read these caches.
                ProviderVlanId = _oduVlanConfiguration.EgressProviderTagVlanId;
                ProviderPriority = _oduVlanConfiguration.EgressProviderTagPriority;
                TagVlanId = _oduVlanConfiguration.EgressTagVlanId;
                TagPriority = _oduVlanConfiguration.EgressTagPriority;

                cbxEgressPort.SelectedValue = _oduVlanConfiguration.EgressModeConfig;
                cbxIngressPort.SelectedValue = _oduVlanConfiguration.IngressModeConfig;

                cbxEgressPort.Enabled = !_isReadOnlyMode;
                cbxIngressPort.Enabled = !_isReadOnlyMode;
            }
            catch (Exception ex) {ErrorLogger.addToLog(ex.StackTrace, ex.Message);}
        }

        private void UdateProviderTagValues()
        {
            m_EgressVLANPriority.Enabled = !_isReadOnlyMode;
            m_EgressVLANId.Enabled = !_isReadOnlyMode;

            // A cached value of zero is shown as an empty box. With ProviderVlanId 0, for example,
            // the ID box is empty and save then demands a value.
            m_EgressVLANPriority.Text = ProviderPriority == 0 ? string.Empty : ProviderPriority.ToString();
            m_EgressVLANId.Text = ProviderVlanId == 0 ? string.Empty : ProviderVlanId.ToString();
        }
        private void UpdateTagValues()
        {
            m_EgressVLANPriority.Enabled = !_isReadOnlyMode;
            m_EgressVLANId.Enabled = !_isReadOnlyMode;

            m_EgressVLANPriority.Text = TagPriority == 0 ? string.Empty : TagPriority.ToString();
            m_EgressVLANId.Text = TagVlanId == 0 ? string.Empty : TagVlanId.ToString();
        }

        /// <summary>
        /// Clears the text before disabling, so a mode that does not use these boxes leaves no
        /// stale tag visible.
        /// </summary>
        private void CloseEgressFields()
        {
            m_EgressVLANPriority.Text = string.Empty;
            m_EgressVLANId.Text = string.Empty;
            m_EgressVLANPriority.Enabled = false;
            m_EgressVLANId.Enabled = false;
        }

        private void CloseFiltersFields()
        {
            _filterTextList.ForEach(a =>
            {
                a.Text = string.Empty;
                a.Enabled = false;
            });            
        }
        /// <summary>
        /// Only nonzero stored entries are written. A zero entry leaves its box as it was, for
        /// example empty after CloseFiltersFields. With IngressFilter {10, 0, …}, box 1 shows 10
        /// and box 2 keeps its current text.
        /// </summary>
        private void UpdtaeFilterValues()
        {
            for (var i = 0; i < MAX_NUMBER_OF_FILTERS; i++)
            {
                _filterTextList[i].Enabled = !_isReadOnlyMode;
                if (_oduVlanConfiguration.IngressFilter[i] != 0)
                {
                    _filterTextList[i].Value = _oduVlanConfiguration.IngressFilter[i];
                }
            }
        }

        /// <summary>
        /// Compares the edited values with the snapshot. With setRequired false it only reports
        /// whether anything differs. With true it calls the matching site setter for each changed
        /// part, commits once through setObjData and shows the result. An exception is logged and
        /// returns false, so during the dry run the save handler then closes without writing.
        /// </summary>
        private bool SetDirtyParameters(bool setRequired)
        {
            bool IsObjDataModified = false;
            try
            {
                // Egress tag values are compared only against the pair that belongs to the
                // selected mode; the other pair is ignored.
                if (EgressPortValue == GlobalConsts.eOduVlanEgressMode.UnTagAll)
                {
                    if (m_EgressVLANPriority.Value != _oduVlanConfiguration.EgressTagPriority 
                        || m_EgressVLANId.Value != _oduVlanConfiguration.EgressTagVlanId)
                    {
                        if (setRequired)
                        {
                            _site.SetOduVlanEgressTag((int)m_EgressVLANId.Value, (int)m_EgressVLANPriority.Value);
                        }
                        IsObjDataModified = true;
                    }
                }
                if (EgressPortValue == GlobalConsts.eOduVlanEgressMode.MasterConfig)
                {
                    if (m_EgressVLANPriority.Value != _oduVlanConfiguration.EgressProviderTagPriority
                        || m_EgressVLANId.Value != _oduVlanConfiguration.EgressProviderTagVlanId)
                    {
                        if (setRequired)
                        {
                            _site.SetOduVlanEgressProvTag((int)m_EgressVLANId.Value, (int)m_EgressVLANPriority.Value);
                        }
                        IsObjDataModified = true;
                    }
                }
                if (IngressPortValue == GlobalConsts.eOduVlanIngressMode.UnTagFilteredVid)
                {
                    var IsChanged = false;
                    for (int i = 0; i < _filterTextList.Count; i++)
                    {
                        // The comparison is positional, so the same IDs in a different box order
                        // still count as a change.
                        if (_filterTextList[i].Value != _oduVlanConfiguration.IngressFilter[i]) IsChanged = true;
                    }
                    if (IsChanged)
                    {
                        var values = new List<int>();
                        // All eight values, zeros included, are passed in box order to build the
                        // filter string.
                        _filterTextList.ForEach(a => values.Add((int)a.Value));
                        var filterString = _oduVlanConfiguration.CreateIngressFilterString(values);
                        if (setRequired)
                        {
                            _site.SetOduVlanFilters(filterString);
                        }
                        IsObjDataModified = true;
                    }
                }
                // Mode changes are checked after the values, and they also mark the data modified
                // even when no value differs.
                if (EgressPortValue != _oduVlanConfiguration.EgressModeConfig)
                {
                    if (setRequired)
                    {
                        _site.SetOduVlanEgressMode(EgressPortValue);
                    }
                    IsObjDataModified = true;
                }
                if (IngressPortValue != _oduVlanConfiguration.IngressModeConfig)
                {
                    if (setRequired)
                    {
                        _site.SetOduVlanIngessMode(IngressPortValue);
                    }
                    IsObjDataModified = true;
                }
                if (IsObjDataModified)
                {
                    if (setRequired)
                    {
                        // The success or failure message depends only on what setObjData returns.
                        var IsSent = _site.setObjData();
                        string message = IsSent ? GlobalResource.VLANSetOperationSucceed : GlobalResource.VLANSetOperationFailed;
                        MessageBox.Show(message, Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                    }                    
                }
                return IsObjDataModified;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private bool IsFilterValuesValid()
        {
            // Because && binds tighter than ||, this reads as (0 < v < 2) or v > 4094. Zero means
            // an unused box and passes: 0 is accepted, while 1 and 4095 are rejected.
            if (_filterTextList.Any(a => a.Value > 0 && a.Value < 2 || a.Value > 4094))
            {
                errorProvider.SetError(lblFilterVlanIds, GlobalResource.frmCnfgMilRTMsg_VlanIdRange + " " + 2 + "-" + 4094);
                return false;
            } 

            var filterValues = new List<int>();
            _filterTextList.ForEach(a => filterValues.Add((int) a.Value));
            string listOfDuplicateValues = string.Empty;
            // Only nonzero values are compared pairwise. Each duplicated value is added to the
            // message once, for example boxes 300, 300, 300 give "300".
            for (int i = 0; i < _filterTextList.Count; i++)
            {
                for (int j = 0; j < _filterTextList.Count; j++)
                {
                    if (filterValues[i] != 0)
                    {
                        if (i != j && filterValues[i] == filterValues[j])
                        {
                            if (!listOfDuplicateValues.Contains(filterValues[i].ToString()))
                            {
                                listOfDuplicateValues = listOfDuplicateValues.Length == 0
                                    ? filterValues[i].ToString()
                                    : listOfDuplicateValues + ", " + filterValues[i];
                            }                            
                        }
                    }
                }
            }
            if (listOfDuplicateValues.Length != 0)
            {
                listOfDuplicateValues = String.Format("Filter values \"{0}\" are set more tham once.", listOfDuplicateValues);
                errorProvider.SetError(lblFilterVlanIds, listOfDuplicateValues);
                return false;
            }
            return true;
        }

        /// <summary>
        /// Returns true and sets the label error when all eight boxes have Value 0, meaning no
        /// filter ID was entered in filter mode.
        /// </summary>
        private bool IsFilterIdEmpty()
        {
            var counter = 0;
            _filterTextList.ForEach(a => { if (a.Value == 0) counter++; });
            if (counter == MAX_NUMBER_OF_FILTERS)
            {
                errorProvider.SetError(lblFilterVlanIds, GlobalResource.VLANIdOneIsMandatory + " " +
                                                        GlobalResource.VLANWhenSelected + " " +
                                                        GlobalResource.VLANUnTagFilteredVIDs);
                return true;
            }
            return false;
        }

        #endregion
    }
}
