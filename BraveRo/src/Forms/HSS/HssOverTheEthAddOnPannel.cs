/*
 * A WinForms user control that edits the Ethernet side of HSS sync settings: the sync protocol, a
 * domain name and a VLAN ID, plus a button that opens a discovery dialog. UpdateProtocols must run
 * first, because it fills the protocol combo. InitData casts that combo's selected item, so it
 * throws if nothing is selected. InitData then loads the VLAN and domain values and attaches
 * change handlers. After that, protocol changes go through UpdateInternalStates, which enables or
 * disables the Ethernet controls. Reading IsErrorOnPage runs validation, which sets an error icon
 * on the first failing control.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo.Forms.HSS
{
    public partial class HssOverTheEthAddOnPannel : UserControl, IHssEthernetConfigData
    {
        /// <summary>
        /// Inclusive bounds for the VLAN ID accepted by IsUserInputCorrect, so 2 and 4094 pass and
        /// 1 or 4095 fail.
        /// </summary>
        private const int MAX_HSS_VLAN_ID = 4094;
        private const int MIN_HSS_VLAN_ID = 2;
        private const int MAX_HSS_VLAN_PRIOR = 6;
        private const int MIN_HSS_VLAN_PRIOR = 0;

        /// <summary>
        /// Inclusive domain name length bounds, matching the text box MaxLength of 8.
        /// </summary>
        private const int MAX_DOMAIN_ID_LENGTH = 8;
        private const int MIN_DOMAIN_ID_LENGTH = 1;

        /// <summary>
        /// Supported protocol set reported by the unit, captured on each UpdateProtocols call.
        /// </summary>
        private GlobalConsts.HssSyncProtocols _currentSupportedProto;

        /// <summary>
        /// ComboBox for the Discovery Menu
        /// </summary>
        public List<string> DiscoveryOptionsList { get; set; }

        /// <summary>
        /// True unless the selected protocol is RFTraffic; recomputed by UpdateInternalStates.
        /// </summary>
        public bool IsHssEthConfigEnabled { get; private set; }


        public string DomainName { get { return txtDomainName.Text; } }

        public string VlanId { get { return txtVlanId.Text; } }

        /// <summary>
        /// Shows "7" while VLAN is enabled and is empty otherwise, because UpdateVlanControlsState
        /// writes it and the box is never editable.
        /// </summary>
        public string VlanPriority { get { return txtVlanPriority.Text; } }

        public GlobalConsts.HssSyncProtocols HssDesiredSyncProto
        {
            get
            {
                // Requires a selected item; with an empty or unbound combo this cast and member
                // access throw.
                return ((HssProtocol)cbxHssProtocols.SelectedItem).CurrentProtocol;
            }

        }

        public bool IsErrorOnPage
        {
            get
            {
                // Each read runs the full validation, so it also clears nothing but may set a new
                // error icon as a side effect.
                return !IsUserInputCorrect();
            }
        }

        /// <summary>
        /// The checkbox handler sets this from the checkbox alone; InitData and
        /// DisableHssEthernetConfiguration additionally require the protocol not to be RFTraffic.
        /// </summary>
        public bool IsVlanEnabled { get; private set; }

        public int VlanDisabledValue { get; private set; }

        private const int VLAN_DISABLED_VAL = 0;
        /// <summary>
        /// Produces "&lt;message&gt;: &lt;min&gt;-&lt;max&gt;", e.g. "...: 2-4094" for the VLAN
        /// range error.
        /// </summary>
        private const string VLAN_RANGE_FORMAT = "{0}: {1}-{2}";

        /// <summary>
        /// global community variable
        /// </summary>
        internal GlobalConsts.eCommunityType SelectedCommunity { get; set; }

        /// <summary>
        /// These write-only flags default to true in the constructor; UseLocalValidation (default
        /// false) decides whether the local or the remote pair is checked.
        /// </summary>
        public bool EthernetSyncAvailableLocal { private get; set; }

        public bool EHssVlanAvailableLocal { private get; set; }

        public bool EthernetSyncAvailableRemote { private get; set; }

        public bool EHssVlanAvailableRemote { private get; set; }

        public bool UseLocalValidation { private get; set; }

        public HssOverTheEthAddOnPannel()
        {
            InitializeComponent();

            // Only fills the list; the combo itself receives these items in InitData.
            InitDiscoveryData();
            VlanDisabledValue = VLAN_DISABLED_VAL;

            SelectedCommunity = GlobalConsts.eCommunityType.ePublic;

            EthernetSyncAvailableLocal = true;
            EHssVlanAvailableLocal = true;
            EthernetSyncAvailableRemote = true;
            EHssVlanAvailableRemote = true;
        }


        private void VlanEnabledCheckedChangedHandler(object sender, EventArgs e)
        {
            // Setting chxVlanEnabled.Checked in code also reaches this handler, but only when the
            // value actually changes.
            IsVlanEnabled = chxVlanEnabled.Checked;
            UpdateVlanControlsState();
        }

        private void InitDiscoveryData()
        {
            // Order matters: StartDiscoveryClickHandler turns the selected index into a
            // DiscoveryOptions value as index + 1, so the first entry maps to 1.
            DiscoveryOptionsList = new List<string>
                                       {
                                           GlobalResource.EHssDiscoveryOptionsAll, GlobalResource.EHssDiscoveryOptionsMasters, 
                                           GlobalResource.EHssDiscoveryOptionsAllThisDomain, GlobalResource.EHssDiscoveryOptionsMastersThisDomain 
                                       };
        }

        public void UpdateProtocols(CODUReflectionObj odu, GlobalConsts.eHSSOperatingStates selectedValue)
        {
            _currentSupportedProto = odu.HSSState.SupportedSyncProto;

            // reset before loading
            cbxHssProtocols.DataSource = null;
            // Bindings and items are cleared so a repeated call does not mix the previous list
            // with the new one.
            cbxHssProtocols.DisplayMember = "";
            cbxHssProtocols.ValueMember = "";
            cbxHssProtocols.Items.Clear();
            cbxHssProtocols.Enabled = true;

            var protocols = new List<HssProtocol>();
            switch (_currentSupportedProto)
            {
                case GlobalConsts.HssSyncProtocols.None:
                    protocols.Add(new HssProtocol(GlobalConsts.HssSyncProtocols.None));
                    // With nothing supported, the single None entry is shown and the user cannot
                    // change it.
                    cbxHssProtocols.Enabled = false;
                    break;
                case GlobalConsts.HssSyncProtocols.RFTraffic:
                    protocols.Add(new HssProtocol(GlobalConsts.HssSyncProtocols.RFTraffic));
                    break;
                case GlobalConsts.HssSyncProtocols.HSSOverUDP:
                    protocols.Add(new HssProtocol(GlobalConsts.HssSyncProtocols.HSSOverUDP));
                    break;
                case GlobalConsts.HssSyncProtocols.RFTrafficAndHSSOverUDP:
                    protocols.Add(new HssProtocol(GlobalConsts.HssSyncProtocols.RFTraffic));
                    protocols.Add(new HssProtocol(GlobalConsts.HssSyncProtocols.HSSOverUDP));
                    // The combined protocol is offered only while HSS is stopped; in other states
                    // only the two single protocols are listed.
                    if (selectedValue == GlobalConsts.eHSSOperatingStates.Stopped) // HSS disabled
                    {
                        protocols.Add(new HssProtocol(GlobalConsts.HssSyncProtocols.RFTrafficAndHSSOverUDP));
                    }
                    break;
                // An unknown value is logged and the list stays empty, so nothing is selectable
                // and later casts of SelectedItem will fail.
                default:
                    string str = string.Format("Incorrect HssSupportedProto received ({0}).", _currentSupportedProto);
                    ErrorLogger.addToLog("HssOverTheEthAddOnPannel::UpdateProtocols", str);
                    break;
            }

            cbxHssProtocols.DisplayMember = "ProtocolDisplayValue";
            cbxHssProtocols.ValueMember = "CurrentProtocol";
            cbxHssProtocols.DataSource = protocols;
            // In Degraded or Error the combined entry is not in the list, so a desired combined
            // protocol is shown as HSSOverUDP instead.
            if ((selectedValue == GlobalConsts.eHSSOperatingStates.Degraded
                || selectedValue == GlobalConsts.eHSSOperatingStates.Error)
                && odu.HSSState.DesiredSyncProto == GlobalConsts.HssSyncProtocols.RFTrafficAndHSSOverUDP)
            {
                cbxHssProtocols.SelectedValue = GlobalConsts.HssSyncProtocols.HSSOverUDP;
            }
            else
            {
                cbxHssProtocols.SelectedValue = odu.HSSState.DesiredSyncProto;
            }

            // Removing before adding keeps a single subscription across repeated calls; on later
            // calls the handler is already attached during the reset, which is why it ignores a
            // null selection.
            cbxHssProtocols.SelectedValueChanged -= HssProtocolsSelectedValueChanged;
            cbxHssProtocols.SelectedValueChanged += HssProtocolsSelectedValueChanged;
        }

        public void UpdateInitialData()
        { }

        #region private methods

        internal void InitData(CODUReflectionObj masterSite)
        {
            // Init VLAN ID
            _vlanId = masterSite.HSSState.HssVlanId == 0 

                     ? 1997 : masterSite.HSSState.HssVlanId;

            // Init VLAN ENBALED/DISABLED
            chxVlanEnabled.Checked = masterSite.HSSState.HssVlanPriority >= 0 
                                     && masterSite.HSSState.HssVlanId > 2;

            // Re-evaluated because the checkbox handler ignores the protocol; e.g. checked with
            // RFTraffic selected gives false.
            IsVlanEnabled = chxVlanEnabled.Checked
                            && ((HssProtocol)cbxHssProtocols.SelectedItem).CurrentProtocol != GlobalConsts.HssSyncProtocols.RFTraffic;

            // Runs after _vlanId is assigned so the ID box shows the loaded value.
            UpdateVlanControlsState();

            // init DomainId
            txtDomainName.Text = string.IsNullOrEmpty(masterSite.HSSState.HssDomainId)
                                     ? GlobalResource.Default
                                     : masterSite.HSSState.HssDomainId;

            // Init Discovery
            DiscoveryOptionsList.ForEach(a => cbxDiscoveryOptions.Items.Add(a));
            // Selects the first option, which later becomes DiscoveryOptions value 1.
            cbxDiscoveryOptions.SelectedIndex = 0;

            UpdateInternalStates();
            // Attached last so loading the initial values does not fire the error-clearing
            // handler.
            AddInternalEventHandlers();
        }

        private void AddInternalEventHandlers()
        {
            cbxHssProtocols.SelectedIndexChanged += ChangesWasMadeHandler;
            txtVlanId.TextChanged += ChangesWasMadeHandler;
            txtDomainName.TextChanged += ChangesWasMadeHandler;
            chxVlanEnabled.CheckedChanged += ChangesWasMadeHandler;
        }

        private void RemoveInternalEventHandlers()
        {
            cbxHssProtocols.SelectedIndexChanged -= ChangesWasMadeHandler;
            txtVlanId.TextChanged -= ChangesWasMadeHandler;
            txtDomainName.TextChanged -= ChangesWasMadeHandler;
            chxVlanEnabled.CheckedChanged -= ChangesWasMadeHandler;
        }

        private void ChangesWasMadeHandler(object sender, EventArgs e)
        {
            // Any edit to a tracked input removes all error icons, so a stale message does not
            // remain until validation runs again.
            hssErrorProvider.Clear();
        }

        private void RemoveEventHandlers()
        {
            // Called from Dispose when disposing with a non-null component container.
            RemoveInternalEventHandlers();
        }

        private void StartDiscoveryClickHandler(object sender, EventArgs e)
        {
            using (var discoveryWindow = new HssDiscoveryWindow(SelectedCommunity))
            {
                // Indexes 0 to 3 become DiscoveryOptions 1 to 4; the using block disposes the
                // dialog after the modal window closes.
                int discoveryOption = cbxDiscoveryOptions.SelectedIndex + 1;
                discoveryWindow.DiscoveryOption = (DiscoveryOptions)discoveryOption;
                discoveryWindow.ShowDialog();
            }
        }

        // Depends on the current protocol we need to disable or not the HssEthernet Configuration part of the screen (VLAN - domainName - ...)
        private void HssProtocolsSelectedValueChanged(object sender, EventArgs e)
        {
            if (cbxHssProtocols.SelectedItem == null) // First time you go to edit tab
            {
                return;
            }

            UpdateInternalStates();
        }

        /// <summary>
        /// Updates all the different internal states
        /// </summary>
        private void UpdateInternalStates()
        {
            // Only RFTraffic turns the Ethernet controls off; None, HSSOverUDP and the combined
            // protocol all leave them on.
            IsHssEthConfigEnabled = ((HssProtocol)cbxHssProtocols.SelectedItem).CurrentProtocol != GlobalConsts.HssSyncProtocols.RFTraffic;
            DisableHssEthernetConfiguration(IsHssEthConfigEnabled);          
        }
    

        /// <summary>
        /// A true argument enables the controls and a false argument disables them.
        /// </summary>
        private void DisableHssEthernetConfiguration(bool isHssConfigEnabled)
        {

            chxVlanEnabled.Enabled = isHssConfigEnabled;
            txtDomainName.Enabled = isHssConfigEnabled;
            txtVlanId.Enabled = isHssConfigEnabled;
            cbxDiscoveryOptions.Enabled = isHssConfigEnabled;
            btnStartDiscovery.Enabled = isHssConfigEnabled;

            // VLAN counts as enabled only when checked and the Ethernet configuration is active,
            // so switching to RFTraffic also blanks the VLAN boxes.
            IsVlanEnabled = chxVlanEnabled.Checked && IsHssEthConfigEnabled;
            UpdateVlanControlsState();
        }

        /// <summary>
        /// Checks stop at the first failure, so only one error icon is set per call. RFTraffic
        /// skips every check.
        /// </summary>
        private bool IsUserInputCorrect()
        {
            if (HssDesiredSyncProto == GlobalConsts.HssSyncProtocols.RFTraffic)
            {
                return true;
            }

            // Verify: Ethernet sync is available
            if (UseLocalValidation ? !EthernetSyncAvailableLocal : !EthernetSyncAvailableRemote)
            {
                hssErrorProvider.SetError(cbxHssProtocols, GlobalResource.EhssNotWorkWithVlanProvider);
                return false;
            }

            // Verify: VLAN is available
            if (IsVlanEnabled)
            {
                if (UseLocalValidation ? !EHssVlanAvailableLocal : !EHssVlanAvailableRemote)
                {
                    hssErrorProvider.SetError(cbxHssProtocols, GlobalResource.EhssVlanNotWorkWithVlan);
                    return false;
                }
            }

            // Verify: Domain ID exists
            if (string.IsNullOrEmpty(DomainName))
            {
                hssErrorProvider.SetError(txtDomainName, GlobalResource.frmLinkPasswordOldPswTooltip);
                return false;
            }

            // Verify: Domain ID is correct
            if (DomainName.Length < MIN_DOMAIN_ID_LENGTH || DomainName.Length > MAX_DOMAIN_ID_LENGTH)
            {
                string msg = string.Format(GlobalResource.HssDomainIdLenthError, MIN_DOMAIN_ID_LENGTH, MAX_DOMAIN_ID_LENGTH);
                hssErrorProvider.SetError(txtDomainName, msg);
                return false;
            }
            if (GlobalMethods.ContainsProhibitedCharacters(DomainName))
            {
                hssErrorProvider.SetError(txtDomainName, GlobalResource.unicodeMsgTitle);
                return false;
            }
            // The word "default" is rejected in any letter case, e.g. "DEFAULT" or "Default".
            if (DomainName.Equals("default", StringComparison.InvariantCultureIgnoreCase))
            {
                hssErrorProvider.SetError(txtDomainName, GlobalResource.DefaultDomainNotValid);
                return false;
            }

            // VLAN ID checks run only when VLAN is effectively enabled; the priority text is never
            // validated.
            if (!IsVlanEnabled)
            {
                return true;
            }

            // Verify: Vlan ID exists
            if (string.IsNullOrEmpty(VlanId))
            {
                hssErrorProvider.SetError(txtVlanId, GlobalResource.VLANIdMandatory);
                return false;
            }

            int VlanIdValue;
            // Text such as "abc" fails here, while "4095" parses and then fails the range check
            // below.
            if (!int.TryParse(VlanId, out VlanIdValue))
            {
                hssErrorProvider.SetError(txtVlanId, GlobalResource.frmLoginMsg_BadFormat);
                return false;
            }
            if (VlanIdValue < MIN_HSS_VLAN_ID || VlanIdValue > MAX_HSS_VLAN_ID)
            {
                string str = string.Format(VLAN_RANGE_FORMAT, GlobalResource.VlanIdErrorTooltip, MIN_HSS_VLAN_ID, MAX_HSS_VLAN_ID);
                hssErrorProvider.SetError(txtVlanId, str);
                return false;
            }

            return true;
        }

        /// <summary>
        /// Holds the loaded VLAN ID. Typed text is not stored back here, so toggling VLAN off and
        /// on restores this value.
        /// </summary>
        private int _vlanId;

        private void UpdateVlanControlsState()
        {
            // The priority box stays disabled in every state; it only displays a value.
            txtVlanPriority.Enabled = false;
            txtVlanId.Enabled = IsVlanEnabled;

            
            txtVlanPriority.Text = IsVlanEnabled ? 7.ToString() : string.Empty;
            // Clearing the box when VLAN is off raises TextChanged, which after InitData also
            // clears the error icons.
            txtVlanId.Text = IsVlanEnabled ? _vlanId.ToString() : string.Empty;
        }

        #endregion
    }
}
