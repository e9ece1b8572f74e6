/*
 * Runs a modal dialog where the user picks an HSS operating state (MASTER, CLIENT or INU) for the
 * local or the remote site of the link. When the selected site supports HSS2, it also picks a
 * radio frame pattern (RFP), and an optional panel holds HSS-over-Ethernet settings. The
 * constructor decides whether the Ethernet panel is shown and queries Ethernet sync. Load then
 * builds the status list, the combobox and the RFP control, checks a radio button, and subscribes
 * to the site reflectors' DataUpdated events. The radio handlers load the checked site's current
 * state into the combobox and refresh the RFP section. OK prompts the alerts, then stores the
 * desired states in fields that the caller reads through the public properties after the dialog
 * closes.
 */
namespace BraveRo.Forms.HSS {

	using System;
	using System.Collections;
	using System.ComponentModel;
	using System.Drawing;
	using System.Windows.Forms;
	using System.Text;
	using System.Collections.Generic;
    using WmuxMVCInterfaces;
    using WmuxBusinessLogic;
    using WmuxCommonCS;

	/// <summary>
	/// HSS Configuration related section.
	/// </summary>
	public class frmHSSConfiguration : FormEx
	{
		#region Data Members

		/// <summary>
		/// Determine if a HSS operating state was changed by the user in the GUI.
		/// </summary>
		private bool m_isOperStateDirty;

        /// <summary>
        /// Determine if a RFP State was changed by the user in the GUI.
        /// </summary>
        private bool m_isRFPStateDirty;

		/// <summary>
		/// Determine if one of the sites was disposed while this form was used.
		/// </summary>
		protected bool m_disposed;
		
		/// <summary>
		/// The current supported sites.
		/// </summary>
		private GlobalConsts.eSites m_supportedSites;

		/// <summary>
		/// The specified desired operating state for the local site. 
		/// </summary>
		private GlobalConsts.eHSSOperatingStates m_desiredOperStateLocal;

		/// <summary>
		/// The specified desired operating state for the remote site.
		/// </summary>
		private GlobalConsts.eHSSOperatingStates m_desiredOperStateRemote;

        /// <summary>
        /// The specified desired RFP State.
        /// </summary>
        private GlobalConsts.eHSSExtPulseTypes m_desiredRFPState;

        /// <summary>
        /// Created by InitHSS2 during Load and assigned even when its init fails, so it is non-null
        /// once Load reaches InitHSS2; the RFP methods below assume that order.
        /// </summary>
        private ctlHSSRFPStatus m_CtlHSSRFPStatus;

        /// <summary>
        /// Set once by UpdateHssOverEthernetVisibility in the constructor; every call into the
        /// Ethernet add-on panel is gated on it.
        /// </summary>
        private bool _hssOverEthernetSupported = false;

	    /// <summary>
	    /// When true, the status list shows only the supported sites and QUERY_ETH_SYNC is sent to
	    /// a single community instead of both.
	    /// </summary>
	    private bool _isSiteConfig;

	    #endregion

		#region Designer Members

		/// <summary>
		/// Besides holding designer components, its non-null value is the condition Dispose uses to
		/// remove handlers and reset the combobox.
		/// </summary>
		private System.ComponentModel.IContainer components;
		internal System.Windows.Forms.Panel pnlOperStates;
		internal System.Windows.Forms.GroupBox grpHubSiteConfiguration;
		internal System.Windows.Forms.Label lblDesc;
		internal System.Windows.Forms.Panel pnlConfigControls;
		/// <summary>
		/// Bound in Load to three CHSSState items, so SelectedValue is an eHSSOperatingStates; it
		/// is moved onto the position of the hidden label of whichever site is selected.
		/// </summary>
		internal CComboBox cbxHSSOperStates;
		/// <summary>
		/// Shares its location with the combobox; shown with INU text when the remote site is
		/// selected.
		/// </summary>
		internal System.Windows.Forms.Label lblLocalOperState;
		/// <summary>
		/// Shown with INU text when the local site is selected, since only one site is edited at a
		/// time.
		/// </summary>
		internal System.Windows.Forms.Label lblRemoteOperState;
		internal System.Windows.Forms.RadioButton rbtnRemote;
		internal System.Windows.Forms.RadioButton rbtnLocal;
		internal System.Windows.Forms.Panel pnlBottom;
		internal System.Windows.Forms.Panel pnlHSSListView;
		public System.Windows.Forms.Button btnCancel;
		public System.Windows.Forms.Button btnOK;
		internal Line Line;
		internal System.Windows.Forms.Panel pnlTop;
		internal System.Windows.Forms.GroupBox grpHSSRFPStatus;
		internal System.Windows.Forms.Label lblHSSChannelBandwidth;
		internal System.Windows.Forms.Panel pnlHSSRFPTable;
		/// <summary>
		/// Holds the RFP warning or error; its error state goes together with the OK button being
		/// disabled.
		/// </summary>
		internal CLabelNotify lblRFPNote;
		internal System.Windows.Forms.ToolTip HSSToolTip;
		/// <summary>
		/// Hidden by the designer and made visible only when either site supports HSS over
		/// Ethernet.
		/// </summary>
		private HssOverTheEthAddOnPannel hssOverTheEthAddOnPannel;

		#endregion

		#region Properties
		/// <summary>
		/// Indicates if 1 or more configurations were changed.
		/// </summary>
		/// <remarks>
		/// If true, the new configuration values for that site can be retrieved.
		/// </remarks>
		public bool IsOperStateDirty 
		{
			// Assigned only in ReturnHssParams, after the user has accepted the alerts.
			get { return m_isOperStateDirty; }
		}

        /// <summary>
        /// Indicates if the RFP state was changed.
        /// </summary>
        public bool IsRFPStateDirty
        {
            // Set true only when the chosen state is MASTER on an HSS2 site and either the RFP was
            // edited or the site was not already master with RFP current enabled.
            get { return m_isRFPStateDirty; }
        }

        /// <summary>
        /// The new desired RFP state.
        /// </summary>
        public GlobalConsts.eHSSExtPulseTypes DesiredRFPState
        {
            // Meaningful only when IsRFPStateDirty is true; otherwise it keeps its default value.
            get { return m_desiredRFPState; }
        }

		/// <summary>
		/// The new desired operating state for the local site.
		/// </summary>
		public GlobalConsts.eHSSOperatingStates DesiredOperStateLocal 
		{
			// The site that was not selected always gets REMOTE; e.g. local chosen as CLIENT gives
			// Local = CLIENT and Remote = REMOTE.
			get { return m_desiredOperStateLocal; }
		}

		/// <summary>
		/// The new desired operating state for the remote site.
		/// </summary>
		public GlobalConsts.eHSSOperatingStates DesiredOperStateRemote 
		{
			get { return m_desiredOperStateRemote; }
		}

        /// <summary>
        /// Reads the product of whichever site's radio is checked, so the result changes as the
        /// user toggles the radios; false when neither is checked or the lookup throws (logged).
        /// </summary>
        private bool Hss2Supported
        {
            get
            {
                try
                {
                    if (rbtnLocal.Checked)
                    {
                        return Link.LocalProductId.HSSP2Supported;
                    }
                    else if (rbtnRemote.Checked)
                    {
                        return Link.RemoteProductId.HSSP2Supported;
                    }

                    return false;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false; // default setting
                }
            }
        }

        /// <summary>
        /// True only when a local product id exists, it supports over-the-Ethernet HSS, and its
        /// reflector reports NTP_V4_V3 or PTP_V2 as the supported sync protocol.
        /// </summary>
        private bool LocalSiteExistsAndHssPtpSupported
        {
            get
            {
                return Link.LocalProductId != null && Link.LocalProductId.HssOverTheEthernetSupported && (Link.LocalSiteReflector.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.NTP_V4_V3 || Link.LocalSiteReflector.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.PTP_V2);
            }
        }

        /// <summary>
        /// Same test as the local property, applied to the remote product and reflector.
        /// </summary>
        private bool RemoteSiteExistsAndHssPtpSupported
        {
            get
            {
                return Link.RemoteProductId != null && Link.RemoteProductId.HssOverTheEthernetSupported && (Link.RemoteSiteReflector.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.NTP_V4_V3 || Link.RemoteSiteReflector.HSSState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.PTP_V2);
            }
        }

	    /// <summary>
	    /// Exposes the add-on panel through IHssEthernetConfigData so the caller can read the
	    /// Ethernet sync choices after the dialog closes.
	    /// </summary>
	    public IHssEthernetConfigData HssEthConfigData
	    {
	        get { return hssOverTheEthAddOnPannel; }
	    }
        #endregion

		#region Constructor
		/// <summary>
		/// Constructor
		/// </summary>
		public frmHSSConfiguration(GlobalConsts.eSites sites, bool isSiteConfig = false)
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();

            // Runs after InitializeComponent because it needs the controls to exist.
            UIMethods.ApplyCultureToForm(this);

			m_supportedSites = sites;
		    _isSiteConfig = isSiteConfig;
            m_disposed = false;

            // Must run before the check below, because it is what sets _hssOverEthernetSupported.
            UpdateHssOverEthernetVisibility();

            if (_hssOverEthernetSupported)
		    {
                // A full configuration queries Ethernet sync on both communities; a site
                // configuration queries only the given site.
                if (!isSiteConfig)
                {
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.QUERY_ETH_SYNC, null, GlobalConsts.eCommunityType.LOCAL);
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.QUERY_ETH_SYNC, null, GlobalConsts.eCommunityType.REMOTE);
                }
                else
                {
                    // LOCAL maps to the LOCAL community and any other value, including
                    // LOCAL_AND_REMOTE, maps to REMOTE.
                    Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.QUERY_ETH_SYNC, null, sites == GlobalConsts.eSites.LOCAL ? GlobalConsts.eCommunityType.LOCAL : GlobalConsts.eCommunityType.REMOTE);
                }
		    }
		}

        /// <summary>
        /// Resizes this form to make room for the "over the ethernet sync addon pannel". This should only run if its actually supported.
        /// </summary>
	    private void UpdateHssOverEthernetVisibility()
	    {
            // Either site supporting it is enough to show the panel; otherwise the designer layout
            // stays untouched.
            _hssOverEthernetSupported = LocalSiteExistsAndHssPtpSupported || RemoteSiteExistsAndHssPtpSupported;

            if (!_hssOverEthernetSupported)
            {
                return;
            }

            // Absolute pixel layout that enlarges the form and moves and grows the bottom panel
            // and list view to fit the add-on panel; change these together with the designer
            // positions.
            Size = new Size(456, 719);
            pnlHSSListView.Size = new Size(434, 140);
            pnlBottom.Location = new Point(0, 429);

            pnlBottom.Size = new Size(450, 178);

            pnlHSSListView.Size = new Size(434, 140);
            hssOverTheEthAddOnPannel.Visible = true;
	    }

	    #endregion

		#region Event Handlers

		/// <summary>
		/// Event handler for the form's Load event. 
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void frmHSSConfiguration_Load(object sender, EventArgs e) 
		{
			// Any exception below is logged and the form stays open in whatever state
			// initialization had reached.
			try
			{
                // 1. Init the HSS Status list
                ctlHSSStatusList ctrlHSSStatusList = new ctlHSSStatusList();
                // The list is sized before initialization and later docked to fill the panel.
                ctrlHSSStatusList.Size = pnlHSSListView.Size;

                // A site configuration lists only the supported sites, otherwise both; the
                // supported sites are passed separately in both cases.
                bool isInit = ctrlHSSStatusList.InitHSSStatusList(_isSiteConfig ? m_supportedSites : GlobalConsts.eSites.LOCAL_AND_REMOTE, m_supportedSites);


                // 2. Check if both devices are available: 
                if (!isInit)
				{
					// When the status list cannot be initialized, the user is told and the form is
					// disposed; the return keeps the rest from running on disposed controls.
					MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed,
                                    this.Text, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    Dispose();
					return;
				}

				pnlHSSListView.Controls.Clear();
                ctrlHSSStatusList.Dock = DockStyle.Fill;
				pnlHSSListView.Controls.Add(ctrlHSSStatusList);

                // SetText trims long site names with an ellipsis to fit the radio button, so the
                // tooltips carry the full names.
                SetText((Link.LocalSiteReflector).Name, rbtnLocal);
                SetText((Link.RemoteSiteReflector).Name, rbtnRemote);
                HSSToolTip.SetToolTip(rbtnLocal, (Link.LocalSiteReflector).Name);
                HSSToolTip.SetToolTip(rbtnRemote, (Link.RemoteSiteReflector).Name);

				// Disables the radio and label of the unsupported site; LOCAL_AND_REMOTE leaves
				// both enabled.
				if (m_supportedSites == GlobalConsts.eSites.LOCAL)
				{
					rbtnRemote.Enabled = false;
					lblRemoteOperState.Enabled = false;
				}
				else if (m_supportedSites == GlobalConsts.eSites.REMOTE)
				{
					rbtnLocal.Enabled = false;
					lblLocalOperState.Enabled = false;
				}
                // The order of these three items is the order in the dropdown; REMOTE is not
                // offered and is mapped by SetValueToHssCombo.
                ArrayList hssOperStatesList = new ArrayList(3);

                hssOperStatesList.Add(new CHSSState((int)GlobalConsts.eHSSOperatingStates.MASTER));
                hssOperStatesList.Add(new CHSSState((int)GlobalConsts.eHSSOperatingStates.CLIENT));
                hssOperStatesList.Add(new CHSSState((int)GlobalConsts.eHSSOperatingStates.INU));

                // Display and value members are set before DataSource so the binding uses them and
                // SelectedValue returns CurrentOperatingState.
                cbxHSSOperStates.DisplayMember = "CurrentOperatingStateDisplayValue";
                cbxHSSOperStates.ValueMember = "CurrentOperatingState";
                cbxHSSOperStates.DataSource = hssOperStatesList;

			    // Must run before InitFormControls, because checking a radio there leads through
			    // SetValueToHssCombo and LoadHss2 into HideRfpStatus, which uses the RFP control
			    // created here.
			    bool isHss2Init = InitHSS2();

				// Checks a radio button, which fires the CheckedChanged handlers that load the
				// selected site's state into the combobox.
				this.InitFormControls();

			    // LoadHss2 is run again only when the RFP control initialized, so the RFP group
			    // matches the site selected above.
			    if (isHss2Init)
			    {
					this.LoadHss2();
			    }

                // For a master on an HSS2 site, this re-evaluates the RFP note and may disable OK
                // until an RFP is chosen.
                if (isHss2Init && GlobalConsts.eHSSOperatingStates.MASTER.Equals(cbxHSSOperStates.SelectedValue))
				{
					this.HandleRfpCurrentEnabled();
				}

			    if (_hssOverEthernetSupported)
			    {
			        // Initializes from the master site, or from the local site when there is no
			        // master.
			        hssOverTheEthAddOnPannel.InitData(Link.MasterSiteReflector ?? Link.LocalSiteReflector);
			    }

				// Handlers are attached last, so setting the initial values above does not trigger
				// HssOperStatesSelectedValueChanged.
				this.AddHandlers();
			}
			catch (Exception loadException)
			{
				ErrorLogger.addToLog(loadException.StackTrace, loadException.Message);
			}
		}

	    /// <summary>
	    /// With RFP current enabled, only a warning is shown; otherwise an error is shown, OK is
	    /// disabled and HssRfpChanged is subscribed so the first RFP selection re-enables OK.
	    /// </summary>
	    private void HandleRfpCurrentEnabled()
		{
			try
			{
                if (Hss2Supported)
                {
                    if (m_CtlHSSRFPStatus.IsRFPCurrentEnabled)
                    {
                        lblRFPNote.NotificatinIcon = GlobalConsts.eNotifyIcon.Warning;
                        lblRFPNote.Text = GlobalResource.frmHSSConfigurationMsg_RfpDepends;
                    }
                    else
                    {
                        lblRFPNote.NotificatinIcon = GlobalConsts.eNotifyIcon.Error;
                        lblRFPNote.Text = GlobalResource.frmCnfgMilRTMsg_FillValidRFP;
                        lblRFPNote.ForeColor = Color.Red;
                        btnOK.Enabled = false;

                        m_CtlHSSRFPStatus.ChangeSelected += HssRfpChanged;
                    }
                }
			}
			catch (Exception loadSite2Exception)
			{
				ErrorLogger.addToLog(loadSite2Exception.StackTrace, loadSite2Exception.Message);
			}
		}

		/// <summary>
		/// One-shot handler: on the first RFP selection it restores OK and the warning note, then
		/// unsubscribes itself.
		/// </summary>
		private void HssRfpChanged(object sender, EventArgs e)
		{
			try
			{
				if (!btnOK.Enabled)
				{
					btnOK.Enabled = true;
                    lblRFPNote.NotificatinIcon = GlobalConsts.eNotifyIcon.Warning;
                    lblRFPNote.Text = GlobalResource.frmHSSConfigurationMsg_RfpDepends;
                    lblRFPNote.ForeColor = SystemColors.ControlText;

					m_CtlHSSRFPStatus.ChangeSelected -= HssRfpChanged;
				}
			}
			catch (Exception loadSiteException)
			{
				ErrorLogger.addToLog(loadSiteException.StackTrace, loadSiteException.Message);
			}
		}

		/// <summary>
		/// Called by the form's Load event.
		/// </summary>
		/// <returns></returns>
		private bool InitHSS2()
		{
			try
			{
                // Assigned before the init call, so the field is non-null even when this method
                // returns false.
                m_CtlHSSRFPStatus = new ctlHSSRFPStatus();
                // Without an available link, only the local site is loaded into the RFP control.
                GlobalConsts.eSites eSite = Link.LinkManager.LinkAvailable ? GlobalConsts.eSites.LOCAL_AND_REMOTE : GlobalConsts.eSites.LOCAL;

                // The BRS flag always comes from the local product, whichever site is selected.
                if (!m_CtlHSSRFPStatus.InitHSSRFP(eSite, Link.LocalProductId.BRSSupported))
                {
                    return false;
                }

                // The panel takes the control's size before the control is added, so the control
                // fits.
                pnlHSSRFPTable.Size = m_CtlHSSRFPStatus.Size;

                pnlHSSRFPTable.Controls.Clear();
                pnlHSSRFPTable.Controls.Add(m_CtlHSSRFPStatus);
                return true;
			}
			catch (Exception loadSite2Exception)
			{
                ErrorLogger.addToLog(loadSite2Exception.StackTrace, loadSite2Exception.Message);
                return false;
			}
		}

        /// <summary>
        /// On selection change, the relevant values are updated.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void HssOperStatesSelectedValueChanged(object sender, EventArgs e)
        {
            try
            {
                // Falls back to the master site when neither radio is checked.
                var odu = Link.MasterSiteReflector;

                // Resets the label of the site that is not being edited to INU.
                if (rbtnLocal.Checked)
                {
                    lblRemoteOperState.Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU;
                    odu = Link.LocalSiteReflector;
                }
                else if (rbtnRemote.Checked)
                {
                    lblLocalOperState.Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU;
                    odu = Link.RemoteSiteReflector;
                }

                GlobalConsts.eHSSOperatingStates currOperState = (GlobalConsts.eHSSOperatingStates)
                cbxHSSOperStates.SelectedValue;

                // Only a master configures the RFP; other states show the read-only RFP status.
                bool isMaster = (currOperState == GlobalConsts.eHSSOperatingStates.MASTER);

                if (Hss2Supported)
	            {
                    // Passing true shows the editable RFP table and note; false shows the status
                    // view.
                    HideRfpStatus(isMaster);
	            }

                if (_hssOverEthernetSupported)
                {
                    // Refreshes the panel's protocol choices for the site and the newly chosen
                    // state.
                    hssOverTheEthAddOnPannel.UpdateProtocols(odu, currOperState);
                }
            }
            catch (Exception valueChangedException)
            {
                ErrorLogger.addToLog(valueChangedException.StackTrace, valueChangedException.Message);
            }
        }

		/// <summary>
		/// Update the combobox with the correct state of the currently checked device.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected virtual void LocalRadioCheckedChanged(object sender, EventArgs e)
		{
			try
			{
				// Runs only when this radio becomes checked; the unchecked event of the same radio
				// is ignored.
				if (rbtnLocal.Checked)
				{
					// Hides the local label and shows the remote one as INU, then moves the
					// combobox onto the local label's position so it stands in for the selected
					// site.
					lblLocalOperState.Visible = false;
					lblRemoteOperState.Visible = true;
                    lblRemoteOperState.Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU;

					cbxHSSOperStates.Location = lblLocalOperState.Location;

                    // If the site's HSS state has not been read yet, the combobox keeps its
                    // previous value.
                    if (Link.LocalSiteReflector.HSSState != null)
                    {
                        SetValueToHssCombo(Link.LocalSiteReflector);

                        if (_hssOverEthernetSupported)
                        {
                            // Uses the combobox value that SetValueToHssCombo has just set.
                            hssOverTheEthAddOnPannel.UpdateProtocols(Link.LocalSiteReflector, (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue);
                            hssOverTheEthAddOnPannel.SelectedCommunity = GlobalConsts.eCommunityType.LOCAL;
                            // May mark Ethernet sync or eHSS VLAN as unavailable for the local
                            // site, based on its VLAN settings.
                            UpdateVlanValidation(GlobalConsts.eSites.LOCAL);
                        }
                        
                    }
                        
				}
			}
			catch (Exception localException)
			{
				ErrorLogger.addToLog(localException.StackTrace, localException.Message);
			}
		}

		/// <summary>
		/// Update the combobox with the correct state of the currently checked device.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		protected virtual void RemoteRadioCheckedChanged(object sender, EventArgs e)
		{
			try
			{
				// Mirror of LocalRadioCheckedChanged for the remote site: it swaps the labels,
				// moves the combobox and loads the remote state.
				if (rbtnRemote.Checked)
				{
					lblLocalOperState.Visible = true;
					lblLocalOperState.Text = GlobalConsts.HSS_OPER_STATE_DISPLAY_INU;
					lblRemoteOperState.Visible = false;

					cbxHSSOperStates.Location = lblRemoteOperState.Location;

                    if (Link.RemoteSiteReflector.HSSState != null)
                    {
                        SetValueToHssCombo(Link.RemoteSiteReflector);

                        if (_hssOverEthernetSupported)
                        {
                            hssOverTheEthAddOnPannel.UpdateProtocols(Link.RemoteSiteReflector, (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue);
                            hssOverTheEthAddOnPannel.SelectedCommunity = GlobalConsts.eCommunityType.REMOTE;
                            UpdateVlanValidation(GlobalConsts.eSites.REMOTE);
                        }

                        
                    }
                        
				}
			}
			catch (Exception remoteException)
			{
				ErrorLogger.addToLog(remoteException.StackTrace, remoteException.Message);
			}
		}

		/// <summary>
		///  OK Button. If the user had changed any state, the new desired states are returned through DesiredOperStateLocal/DesiredOperStateRemote.
		///  These values are read from the control's flags if isDirty is true. 
		/// If an updated state is returned, remember to check if the value is "-1" before using it.
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void btnOK_Click(object sender, EventArgs e)
		{
			try
            {
                // Tells the panel which site's validation to apply before its error state is read.
                hssOverTheEthAddOnPannel.UseLocalValidation = rbtnLocal.Checked;

			    // Keeps the dialog open while a visible Ethernet panel reports errors; a hidden
			    // panel is not checked.
			    if (hssOverTheEthAddOnPannel.Visible && hssOverTheEthAddOnPannel.IsErrorOnPage)
			    {
			        return;
			    }

                // This is set before the alert prompt, and ReturnHssParams sets it back to None when
                // the user rejects the alerts. With nothing changed it closes the form without
                // setting the dirty flags, so callers should also check IsOperStateDirty and
                // IsRFPStateDirty.
                this.DialogResult = DialogResult.OK;

				// If neither radio is checked, nothing more happens and DialogResult stays OK.
				if (rbtnLocal.Checked)
				{
					ReturnHssParams(true);
				}
				else if (rbtnRemote.Checked)
				{
					ReturnHssParams(false);
				}
			}
			catch (Exception setupException)
			{
				ErrorLogger.addToLog(setupException.StackTrace, setupException.Message);
			}
		}

        /// <summary>
        /// Cancel button.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
		private void btnCancel_Click(object sender, EventArgs e)
		{
			try
			{
				// The designer also gives this button DialogResult Cancel and makes it the form's
				// CancelButton.
				this.Close();
				this.DialogResult = DialogResult.Cancel;
			}
			catch (Exception cancelException)
			{
				ErrorLogger.addToLog(cancelException.StackTrace, cancelException.Message);
			}
		}

		#endregion

		#region Init

		/// <summary>
		/// Called by the form's Load event. 
		/// Configure the form controls according to the supported sites and the current operating states.
		/// </summary>
		/// <returns></returns>
		private void InitFormControls()
		{
			try
			{
				// Chooses the initial radio button; each case returns early, with no radio
				// checked, when a needed HSS state has not been read.
				switch (m_supportedSites)
				{
					case GlobalConsts.eSites.LOCAL_AND_REMOTE: 
						// Both sites' HSS states must exist before either radio is chosen.
						if (Link.LocalSiteReflector.HSSState == null || Link.RemoteSiteReflector.HSSState == null) return;
						UpdateHssConfigForm(GlobalConsts.eSites.LOCAL_AND_REMOTE);

						// Prefers the local site unless it is in REMOTE state; e.g. local REMOTE
						// and remote MASTER checks the remote radio; if both are REMOTE, it falls
						// back to whichever radio is enabled.
						if (Link.LocalSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.REMOTE && rbtnLocal.Enabled) rbtnLocal.Checked = true;
						else if (Link.RemoteSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.REMOTE && rbtnRemote.Enabled) rbtnRemote.Checked = true;
						else if (rbtnLocal.Enabled) rbtnLocal.Checked = true;
						else if (rbtnRemote.Enabled) rbtnRemote.Checked = true;
						break;

					case GlobalConsts.eSites.LOCAL:
						// A single-site form checks only that site's radio, and only if it is
						// enabled.
						if (Link.LocalSiteReflector.HSSState == null) return;
						UpdateHssConfigForm(GlobalConsts.eSites.LOCAL);
						if (rbtnLocal.Enabled) rbtnLocal.Checked = true;

						break;

					case GlobalConsts.eSites.REMOTE:
						if (Link.RemoteSiteReflector.HSSState == null) return;
						UpdateHssConfigForm(GlobalConsts.eSites.REMOTE);
						if (rbtnRemote.Enabled) rbtnRemote.Checked = true;

						break;
				}
			}
			catch (Exception initControlsException)
			{
                ErrorLogger.addToLog(initControlsException.StackTrace, initControlsException.Message);
			}
		}

        /// <summary>
        /// Set the results of a query in relation to the combobox on this dialog.
        /// </summary>
        /// <param name="odu">The element which was queried for HSS</param>
        private void SetValueToHssCombo(CODUReflectionObj odu)
        {
            try
            {
                // REMOTE is not in the combobox, so it is shown as INU when external pulses are
                // not detected and as MASTER otherwise; in both cases the INU text is recorded as
                // the initial value that dirty checks compare against.
                if (odu.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.REMOTE)
                {
                    if (odu.HSSState.ExternalPulsesDetectionStatus == GlobalConsts.eHSSExtPulsesDetectionStatus.NOT_DETECTED)
                    {
                        // 6.0 Do not remove. This is because the enum changed its representation of INU. 
                        cbxHSSOperStates.SelectedValue = GlobalConsts.eHSSOperatingStates.INU;
                        cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU);
                    }
                    else
                    {
                        cbxHSSOperStates.SelectedValue = GlobalConsts.eHSSOperatingStates.MASTER;
                        cbxHSSOperStates.updateInitialValue(GlobalConsts.HSS_OPER_STATE_DISPLAY_INU);
                    }
                }
                else
                {
                    // Any other state is selected directly, and the text the combobox now shows
                    // becomes its initial value.
                    cbxHSSOperStates.SelectedValue = odu.HSSState.CurrentOperatingState;
                    cbxHSSOperStates.updateInitialValue(cbxHSSOperStates.Text);
                }

                // Refreshes the RFP section for the newly selected site, because Hss2Supported
                // depends on which radio is checked.
                LoadHss2();
            }
            catch (Exception toValueException)
            {
                ErrorLogger.addToLog(toValueException.StackTrace, toValueException.Message);
            }
        }

        /// <summary>
        /// Get the values query values and update the form accordingly.
        /// </summary>
        private void LoadHss2()
        {
            try
            {
				// For a site without HSS2, the RFP group is hidden and OK is enabled, because no
				// RFP choice applies.
				if (!Hss2Supported)
				{
                    // The Visible checks stop repeated calls from shrinking or growing the form
                    // twice; e.g. a 180-pixel group removes 180 from the height once and adds it
                    // back once.
                    if (grpHSSRFPStatus.Visible)
                    {
                        grpHSSRFPStatus.Visible = false;
                        Size = new Size(Size.Width, Size.Height - grpHSSRFPStatus.Size.Height);
                    }

					btnOK.Enabled = true;
				    return;
				}

                if (!grpHSSRFPStatus.Visible)
                {
                    grpHSSRFPStatus.Visible = true;
                    Size = new Size(Size.Width, Size.Height + grpHSSRFPStatus.Size.Height);
                }

                // MASTER shows the editable RFP table; any other state shows the status view.
                HideRfpStatus(((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue == GlobalConsts.eHSSOperatingStates.MASTER));
            }
            catch (Exception toValueException)
            {
                ErrorLogger.addToLog(toValueException.StackTrace, toValueException.Message);
            }
        }

		/// <summary>
		/// The parameter really means "show the RFP table": true shows the table, note and
		/// bandwidth label and hides the status; false does the reverse.
		/// </summary>
		private void HideRfpStatus(bool hide)
		{
			try
			{
                m_CtlHSSRFPStatus.VisibleRFPTable = hide;
				m_CtlHSSRFPStatus.VisibleRFPStatus = !hide;
				lblRFPNote.Visible = hide;
				lblHSSChannelBandwidth.Visible = hide;

				if (hide)
				{
					grpHSSRFPStatus.Text = GlobalResource.frmHSSConfigurationTxt_grpHSSRFPStatus;
					// May disable OK when RFP current is not enabled.
					HandleRfpCurrentEnabled();
				}
				else
				{	
					grpHSSRFPStatus.Text = GlobalResource.frmCnfgMilRTMsg_RfpStatus;
					// The status view needs no RFP choice, so OK is always enabled here.
					btnOK.Enabled = true;
				}
			}
			catch (Exception loadException)
			{
                ErrorLogger.addToLog(loadException.StackTrace, loadException.Message);
			}
		}

	    /// <summary>
        /// Resets the HSS Oper States list for re-use.
        /// </summary>
        private void ResetHssOperStatesList()
        {
            try
            {
                // DataSource is cleared first because WinForms does not allow changing Items on a
                // data-bound combobox.
                if (cbxHSSOperStates.Items != null)
                {
                    cbxHSSOperStates.DataSource = null;
                    cbxHSSOperStates.DisplayMember = "";
                    cbxHSSOperStates.ValueMember = "";
                    cbxHSSOperStates.Items.Clear();
                }
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }

        #endregion

		#region Public member functions

        /// <summary>
        /// Prepare the data for the form's return values: User had clicked OK, and also changed the GUI. 
        /// Prompt the user with a desired HSS operating state if he had made any changes.
        /// </summary>
        /// <param name="isLocal">Indicated if this is for the local site or the remote site</param>
        private void ReturnHssParams(bool isLocal)
        {
            try
            {
                // Sites without HSS2 report None as the RFP passed to the alert checks.
                var currentRfpStatus = Hss2Supported
                    ? m_CtlHSSRFPStatus.RFPStatus
                    : GlobalConsts.eHSSExtPulseTypes.None;

                // With nothing dirty, the form closes with the OK result from btnOK_Click and the
                // dirty flags stay false.
                if (cbxHSSOperStates.IsDirty || (Hss2Supported && m_CtlHSSRFPStatus.IsDirty))
                {
					// Guards the casts below against a value that is not an operating state.
					if (cbxHSSOperStates.SelectedValue is GlobalConsts.eHSSOperatingStates)
					{
						// The prompt returns false when the user rejects the alerts or a needed
						// reflector is missing.
						bool isAlert = PromptHssMessage(isLocal, currentRfpStatus, m_CtlHSSRFPStatus.IsDirty);
						if (isAlert)
						{
							Close();
							this.DialogResult = DialogResult.OK;

                            // Recorded only after the user accepts the alerts; a rejected prompt
                            // leaves every result unchanged.
                            m_isOperStateDirty = cbxHSSOperStates.IsDirty;

                            // The site being edited takes the chosen state and the other one
                            // becomes REMOTE; e.g. remote chosen as MASTER gives Local REMOTE and
                            // Remote MASTER.
                            if (isLocal)
                            {
                                m_desiredOperStateLocal = (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue;
                                m_desiredOperStateRemote = GlobalConsts.eHSSOperatingStates.REMOTE;
                            }
                            else
                            {
                                m_desiredOperStateLocal = GlobalConsts.eHSSOperatingStates.REMOTE;
                                m_desiredOperStateRemote = (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue;
                            }

					        // The site's state as last read, used to tell whether it was already
					        // master.
					        GlobalConsts.eHSSOperatingStates initialState = isLocal
					            ? Link.LocalSiteReflector.HSSState.CurrentOperatingState
					            : Link.RemoteSiteReflector.HSSState.CurrentOperatingState;

							// if RfpCurrentEnabled is initially on, and the user changed to MASTER, or changes RFP 
							if (Hss2Supported && (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue == GlobalConsts.eHSSOperatingStates.MASTER && 
								(m_CtlHSSRFPStatus.IsDirty || (initialState != GlobalConsts.eHSSOperatingStates.MASTER && m_CtlHSSRFPStatus.IsRFPCurrentEnabled)) )
							{
								// E.g. a CLIENT site with RFP current enabled switched to MASTER,
								// without touching the RFP table, still reports the RFP as dirty
								// with the control's current RFPStatus.
								m_isRFPStateDirty = true;

                                m_desiredRFPState = m_CtlHSSRFPStatus.RFPStatus;
							}
						}
						else
						{
							// None cancels the OK result set in btnOK_Click, so the dialog stays
							// open for more edits.
							this.DialogResult = DialogResult.None;
						}
					}
				}
                else 
                {
					this.Close();
                }
			} 
            catch (Exception returnParamsException)
            {
				ErrorLogger.addToLog(returnParamsException.StackTrace, returnParamsException.Message);
			} 
		}

		/// <summary>
		/// Prepare a message to be used for alerts or other feedback.
		/// </summary>
		/// <param name="isLocal"></param>
		/// <param name="hssRfpStatus"></param>
		/// <param name="isRfpDirty"></param>
		/// <returns></returns>
        private bool PromptHssMessage(bool isLocal, GlobalConsts.eHSSExtPulseTypes hssRfpStatus, bool isRfpDirty)
		{
			try
			{
				// Builds one alert list from the sites involved, adds the FCC and RFP alerts, and
				// shows it only when it is not empty.
				List<CAlertObj> localAlertsArray = null;
				List<CAlertObj> remoteAlertsArray = null;
				List<CAlertObj> alertsList = new List<CAlertObj>();
				bool switchNeeded = false;

				switch (m_supportedSites)
				{
					case GlobalConsts.eSites.LOCAL_AND_REMOTE:
						// A missing reflector returns false, which the caller treats like rejected
						// alerts.
						if (Link.LocalSiteReflector == null || Link.RemoteSiteReflector == null) return false;

						if (isLocal)
						{
							localAlertsArray = Link.LocalSiteReflector.getHSSAlertMessages((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue, hssRfpStatus);
							// The site not being edited is checked against the REMOTE state it
							// will receive.
							remoteAlertsArray = Link.RemoteSiteReflector.getHSSAlertMessages(GlobalConsts.eHSSOperatingStates.REMOTE, hssRfpStatus);
							// The pair passed is the chosen state and REMOTE, in local and remote
							// order.
							switchNeeded = HssHelper.IsMasterSwitchNeeded((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue, GlobalConsts.eHSSOperatingStates.REMOTE);
						}
						else
						{
							localAlertsArray = Link.LocalSiteReflector.getHSSAlertMessages(GlobalConsts.eHSSOperatingStates.REMOTE, hssRfpStatus);
							remoteAlertsArray = Link.RemoteSiteReflector.getHSSAlertMessages((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue, hssRfpStatus);
							switchNeeded = HssHelper.IsMasterSwitchNeeded(GlobalConsts.eHSSOperatingStates.REMOTE, (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue);
						}

						if (localAlertsArray != null && localAlertsArray.Count > 0) alertsList.AddRange(localAlertsArray);

						if (remoteAlertsArray != null && remoteAlertsArray.Count > 0) alertsList.AddRange(remoteAlertsArray);

						break;

					case GlobalConsts.eSites.LOCAL:
						if (Link.LocalSiteReflector == null) return false;

						localAlertsArray = Link.LocalSiteReflector.getHSSAlertMessages((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue, hssRfpStatus);
                        // With a single site, the other side of the pair is CU instead of REMOTE.
                        switchNeeded = HssHelper.IsMasterSwitchNeeded((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue, GlobalConsts.eHSSOperatingStates.CU);

						if (localAlertsArray != null && localAlertsArray.Count > 0) alertsList.AddRange(localAlertsArray);

						break;

					case GlobalConsts.eSites.REMOTE:
						if (Link.RemoteSiteReflector == null) return false;

                        remoteAlertsArray = Link.RemoteSiteReflector.getHSSAlertMessages((GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue, hssRfpStatus);
                        switchNeeded = HssHelper.IsMasterSwitchNeeded(GlobalConsts.eHSSOperatingStates.CU, (GlobalConsts.eHSSOperatingStates)cbxHSSOperStates.SelectedValue);

						if (remoteAlertsArray != null && remoteAlertsArray.Count > 0) alertsList.AddRange(remoteAlertsArray);

						break;
				}

                // The master-switch alert is added only for FCC DFS products, based on the local
                // product id.
                if (Link.LocalProductId.IsFCCDFSProduct) 
                {
                    if (switchNeeded)
                    {
                        alertsList.Add(new CAlertObj(GlobalConsts.eAlertIds.ODU_FCC_MASTER_STATE, GlobalConsts.eNodeNames.Wizard_HSS, GlobalConsts.eSeverities.Waiting));
                    }
                }

				// An edited RFP always adds an alert, so an accepted RFP change is always
				// prompted.
				if (isRfpDirty) alertsList.Add(new CAlertObj(GlobalConsts.eAlertIds.HSS_RFP_CHANGED, GlobalConsts.eNodeNames.Wizard_HSS, GlobalConsts.eSeverities.Waiting));

				// Do nothing
                if (alertsList.Count == 0) return true;

                // Prompt alert
                AlertsManager.AddAlerts(AlertsManager.eSenders.eWizardHSS, alertsList);
                // The user's answer becomes the result; the list is cleared after it has been
                // handed to the alerts manager.
                bool returnValue = AlertsManager.PromptAlerts(AlertsManager.eSenders.eWizardHSS, this);
                alertsList.Clear();

				return returnValue;

			}
			catch (Exception promptException)
            {
                ErrorLogger.addToLog(promptException.StackTrace, promptException.Message);
				return false;
			}
		}

		/// <summary>
		/// Set a label's text according to its width and the text length. 
		/// </summary>
		/// <param name="text"></param>
		/// <param name="control"></param>
		private void SetText(string text, Control control)
		{
			// Reserves 18 pixels beyond the measured text when deciding what fits in the control.
			const int LABEL_MARGIN = 18;
			// Used only for measuring and disposed in the finally block.
			Graphics graphics = this.CreateGraphics();
			StringBuilder resultText = new StringBuilder(text);	// Call StringBuilder constructor in order to calculate text.

			try
			{
                // Change label text only if necessary.
				if (control.Width >= graphics.MeasureString(text, control.Font).Width + graphics.MeasureString("W", control.Font).Width + LABEL_MARGIN)
				{
					// The full text fits together with a spare "W" and the margin, so it is used
					// unchanged.
					control.Text = text;
					return;
				}

				// Room kept for the ellipsis: "...W" plus the margin.
				float dotsLength = graphics.MeasureString("...W", control.Font).Width + LABEL_MARGIN;

				// Drops characters from the end until the rest plus dotsLength fits; e.g. a
				// 200-pixel control with dotsLength 40 keeps the longest prefix that measures at
				// most 160 pixels.
				while (control.Width < graphics.MeasureString(resultText.ToString(), control.Font).Width + dotsLength)
				{
                    // Subtract the last character.
					resultText.Remove(resultText.Length - 1, 1);
				}

				// If even an empty prefix does not fit, Remove throws and the catch sets the full
				// text.
				resultText.Append("...");
				control.Text = resultText.ToString();
			}
			catch (Exception exception)
			{
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
				control.Text = text;
			}
			finally
			{
				graphics.Dispose();
				graphics = null;
				resultText = null;
			}
		}

		#endregion

		#region Add/Remove Handlers
		/// <summary>
		/// Handle the data query events for both devices.
		/// </summary>
		private void AddHandlers()
		{
			try
			{
                // Each subscription is skipped when the reflector or the combobox does not exist.
                if (Link.LocalSiteReflector != null)
                {
                    Link.LocalSiteReflector.DataUpdated += DataUpdatedLocal;
                }

                if (Link.RemoteSiteReflector != null)
                {
                    Link.RemoteSiteReflector.DataUpdated += DataUpdatedRemote;
                }

                if (cbxHSSOperStates != null)
                {
                    cbxHSSOperStates.SelectedValueChanged += HssOperStatesSelectedValueChanged;
                }
			}
			catch (Exception addException)
			{
                ErrorLogger.addToLog(addException.StackTrace, addException.Message);
			}
		}

        /// <summary>
        /// Remove the handlers that were registered by this form.
        /// </summary>
        private void RemoveHandlers()
        {
            try
            {
                if (Link.LocalSiteReflector != null)
                {
                    Link.LocalSiteReflector.DataUpdated -= DataUpdatedLocal;
                }

                if (Link.RemoteSiteReflector != null)
                {
                    Link.RemoteSiteReflector.DataUpdated -= DataUpdatedRemote;
                }

                if (cbxHSSOperStates != null)
                {
                    cbxHSSOperStates.SelectedValueChanged -= HssOperStatesSelectedValueChanged;
                }

                // Matches the condition under which HandleRfpCurrentEnabled subscribed; removing a
                // delegate that is not subscribed has no effect.
                if (m_CtlHSSRFPStatus != null && !m_CtlHSSRFPStatus.IsRFPCurrentEnabled)
                {
                    m_CtlHSSRFPStatus.ChangeSelected -= HssRfpChanged;
                }
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }
        }

		#endregion

		#region Event Handlers
		/// <summary>
		/// Event handler the QUERY_ODU_BRAIN_READBACK_STATE_HSS event, of the local BU.
		/// </summary>
		/// <param name="p_queryStage"></param>
		private void DataUpdatedLocal(GlobalConsts.eQueryStages p_queryStage)
		{
			try
			{
				// An HSS readback refreshes the radio enabled states; a logic-version stage
				// rechecks VLAN limits for Ethernet sync.
				if (p_queryStage == GlobalConsts.eQueryStages.QUERY_ODU_BRAIN_READBACK_STATE_HSS)
				{
					UpdateHssConfigForm(GlobalConsts.eSites.LOCAL);
				}
                if (p_queryStage == GlobalConsts.eQueryStages.QUERY_ODU_BRAN_BRAIN_LOGIC_VERSION)
                {
                    UpdateVlanValidation(GlobalConsts.eSites.LOCAL);
                }
			}
			catch (Exception eventHandlerException)
			{
				ErrorLogger.addToLog(eventHandlerException.StackTrace, eventHandlerException.Message);
			}
		}

		/// <summary>
		/// Event handler the QUERY_ODU_BRAIN_READBACK_STATE_HSS event, of the remote BU.
		/// </summary>
		/// <param name="p_queryStage"></param>
		private void DataUpdatedRemote(GlobalConsts.eQueryStages p_queryStage)
		{
			try
			{
				// Same as DataUpdatedLocal, for the remote site.
				if (p_queryStage == GlobalConsts.eQueryStages.QUERY_ODU_BRAIN_READBACK_STATE_HSS)
				{
					UpdateHssConfigForm(GlobalConsts.eSites.REMOTE);
				}
                if (p_queryStage == GlobalConsts.eQueryStages.QUERY_ODU_BRAN_BRAIN_LOGIC_VERSION)
                {
                    UpdateVlanValidation(GlobalConsts.eSites.REMOTE);
                }
			}
			catch (Exception eventHandlerException)
			{
				ErrorLogger.addToLog(eventHandlerException.StackTrace, eventHandlerException.Message);
			}
		}
		#endregion

		#region Update Form Functions
		/// <summary>
		/// Update the "Operational States" text box. 
		/// </summary>
        /// <param name="p_updatedSite"></param>
        private void UpdateHssConfigForm(GlobalConsts.eSites p_updatedSite)
        {
            try
            {
                GlobalConsts.eSites eUpdatedSite = p_updatedSite;

                // LOCAL_AND_REMOTE updates both radios; the single-site cases update only their
                // own radio.
                switch (eUpdatedSite)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE:
                        // A site whose HSS state has not been read cannot be selected.
                        if (Link.LocalSiteReflector.HSSState == null)
                        {
                            rbtnLocal.Enabled = false;
                        }
                        else
                        {
                            // A site in CU state cannot be configured from this dialog, so its
                            // radio button is disabled, as is a site the form does not support
                            // (Load disabled it).
                            rbtnLocal.Enabled = (Link.LocalSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.CU) && m_supportedSites != GlobalConsts.eSites.REMOTE;
                        }

                        if (Link.RemoteSiteReflector.HSSState == null)
                        {
                            rbtnRemote.Enabled = false;
                        }
                        else
                        {
                            // A remote in CU state, or a form limited to the local site, keeps the
                            // remote radio disabled.
                            rbtnRemote.Enabled = (Link.RemoteSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.CU) && m_supportedSites != GlobalConsts.eSites.LOCAL;

                        }

                        break;

                    case GlobalConsts.eSites.LOCAL:
                        if (Link.LocalSiteReflector.HSSState == null)
                        {
                            rbtnLocal.Enabled = false;
                        }
                        else
                        {
                            // Same rule as the combined case, applied to the local radio only.
                            rbtnLocal.Enabled = (Link.LocalSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.CU) && m_supportedSites != GlobalConsts.eSites.REMOTE;
                        }

                        break;

                    case GlobalConsts.eSites.REMOTE:
                        if (Link.RemoteSiteReflector.HSSState == null)
                        {
                            rbtnRemote.Enabled = false;
                        }
                        else
                        {
                            // Same rule as the combined case, applied to the remote radio only.
                            rbtnRemote.Enabled = (Link.RemoteSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.CU) && m_supportedSites != GlobalConsts.eSites.LOCAL;

                        }

                        break;

                }
            }
            catch (Exception updateException)
            {
                ErrorLogger.addToLog(updateException.StackTrace, updateException.Message);
            }
        }

        private void UpdateVlanValidation(GlobalConsts.eSites updatedSite)
        {
            try
            {
                // Both flags start true and can only be cleared here; this method never sets the
                // panel's availability back to true.
                bool vlanCanUseEthernetSync = true;
                bool ethernetvlanCanUseVlanSync = true;

                CODUReflectionObj refObj = null;

                // Only LOCAL and REMOTE select a reflector.
                if (updatedSite == GlobalConsts.eSites.LOCAL)
                {
                    refObj = Link.LocalSiteReflector;
                }
                else if (updatedSite == GlobalConsts.eSites.REMOTE)
                {
                    refObj = Link.RemoteSiteReflector;
                }

                if (refObj.VLANTaggingObj.Supported)
                {
                    // Egress TRANSPARENT or UNTAG on any of LAN1, LAN2 or SFP makes Ethernet sync
                    // unavailable.
                    if (refObj.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.TRANSPARENT ||
                        refObj.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.UNTAG ||
                        refObj.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.TRANSPARENT ||
                        refObj.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.UNTAG ||
                        refObj.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.TRANSPARENT ||
                        refObj.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.UNTAG)
                    {
                        vlanCanUseEthernetSync = false;
                    }
                }

                // An ODU VLAN with transparent egress also makes Ethernet sync unavailable.
                if (vlanCanUseEthernetSync && refObj.SiteConfig.OduVlanSupported)
                {
                    if (refObj.OduVlanconfigurations.EgressModeConfig == GlobalConsts.eOduVlanEgressMode.TRANSPARENT)
                    {
                        vlanCanUseEthernetSync = false;
                    }
                }

                // Once Ethernet sync is unavailable, the eHSS VLAN checks are skipped and that
                // flag is left unchanged.
                if (!vlanCanUseEthernetSync)   // No need to overhead and check ethernetvlanCanUseVlanSync if we know it wont be used.
                {
                    if (updatedSite == GlobalConsts.eSites.LOCAL)
                    {
                        hssOverTheEthAddOnPannel.EthernetSyncAvailableLocal = false;
                    }
                    else
                    {
                        hssOverTheEthAddOnPannel.EthernetSyncAvailableRemote = false;
                    }

                    return;
                }

                if (refObj.VLANTaggingObj.Supported)
                {
                    // Ingress UNTAG on any port makes eHSS VLAN unavailable.
                    if (refObj.VLANTaggingObj.LAN1.IngressMode.DataValue == eVLANIngressModes.UNTAG ||
                        refObj.VLANTaggingObj.LAN2.IngressMode.DataValue == eVLANIngressModes.UNTAG ||
                        refObj.VLANTaggingObj.SFP.IngressMode.DataValue == eVLANIngressModes.UNTAG)
                    {
                        ethernetvlanCanUseVlanSync = false;
                    }
                }

                if (ethernetvlanCanUseVlanSync && refObj.SiteConfig.OduVlanSupported)
                {
                    // An ODU VLAN with UNTAG egress also makes eHSS VLAN unavailable.
                    if (refObj.OduVlanconfigurations.EgressModeConfig == GlobalConsts.eOduVlanEgressMode.UNTAG)
                    {
                        ethernetvlanCanUseVlanSync = false;
                    }
                }

                if (!ethernetvlanCanUseVlanSync)
                {
                    if (updatedSite == GlobalConsts.eSites.LOCAL)
                    {
                        hssOverTheEthAddOnPannel.EHssVlanAvailableLocal = false;
                    }
                    else
                    {
                        hssOverTheEthAddOnPannel.EHssVlanAvailableRemote = false;
                    }
                }
            }
            catch (Exception exception)
            {
                ErrorLogger.addToLog(exception.StackTrace, exception.Message);
            }

        }
		#endregion

		#region Clean up
		protected override void Dispose(bool disposing) 
		{
			// Handlers are removed only on managed disposal with a non-null container; this path
			// also runs when Load disposes the form early, before AddHandlers ran, which is
			// harmless because removing absent delegates does nothing.
			if (disposing && components != null) 
			{
				components.Dispose();
				this.RemoveHandlers();
				this.ResetHssOperStatesList();
			}

			// Always called so the base form releases its own resources, even when the branch
			// above is skipped.
			base.Dispose(disposing);
		}
		#endregion

		#region Windows Form Designer generated code
		/// <summary>
		/// Required method for Designer support - do not modify
		/// the contents of this method with the code editor.
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmHSSConfiguration));
			this.pnlOperStates = new System.Windows.Forms.Panel();
			this.grpHubSiteConfiguration = new System.Windows.Forms.GroupBox();
			this.lblDesc = new System.Windows.Forms.Label();
			this.pnlConfigControls = new System.Windows.Forms.Panel();
			this.cbxHSSOperStates = new CComboBox(this.components);
			this.lblLocalOperState = new System.Windows.Forms.Label();
			this.lblRemoteOperState = new System.Windows.Forms.Label();
			this.rbtnRemote = new System.Windows.Forms.RadioButton();
			this.rbtnLocal = new System.Windows.Forms.RadioButton();
			this.pnlBottom = new System.Windows.Forms.Panel();
			this.pnlHSSListView = new System.Windows.Forms.Panel();
			this.btnCancel = new System.Windows.Forms.Button();
			this.btnOK = new System.Windows.Forms.Button();
			this.Line = new Line();
			this.pnlTop = new System.Windows.Forms.Panel();
			this.grpHSSRFPStatus = new System.Windows.Forms.GroupBox();
			this.pnlHSSRFPTable = new System.Windows.Forms.Panel();
			this.lblHSSChannelBandwidth = new System.Windows.Forms.Label();
			this.lblRFPNote = new CLabelNotify(this.components);
			this.HSSToolTip = new System.Windows.Forms.ToolTip(this.components);
			this.hssOverTheEthAddOnPannel = new HssOverTheEthAddOnPannel();
			this.pnlOperStates.SuspendLayout();
			this.grpHubSiteConfiguration.SuspendLayout();
			this.pnlConfigControls.SuspendLayout();
			this.pnlBottom.SuspendLayout();
			this.pnlTop.SuspendLayout();
			this.grpHSSRFPStatus.SuspendLayout();
			this.SuspendLayout();
			// 
			// pnlOperStates
			// 
			this.pnlOperStates.BackColor = System.Drawing.SystemColors.Control;
			this.pnlOperStates.Controls.Add(this.grpHubSiteConfiguration);
			this.pnlOperStates.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlOperStates.Location = new System.Drawing.Point(0, 0);
			this.pnlOperStates.Name = "pnlOperStates";
			this.pnlOperStates.Size = new System.Drawing.Size(450, 104);
			this.pnlOperStates.TabIndex = 8;
			// 
			// grpHubSiteConfiguration
			// 
			this.grpHubSiteConfiguration.Controls.Add(this.lblDesc);
			this.grpHubSiteConfiguration.Controls.Add(this.pnlConfigControls);
			this.grpHubSiteConfiguration.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.grpHubSiteConfiguration.Location = new System.Drawing.Point(5, 8);
			this.grpHubSiteConfiguration.Name = "grpHubSiteConfiguration";
			this.grpHubSiteConfiguration.Size = new System.Drawing.Size(440, 96);
			this.grpHubSiteConfiguration.TabIndex = 7;
			this.grpHubSiteConfiguration.TabStop = false;
			this.grpHubSiteConfiguration.Tag = "frmHSSConfigurationTxt_grpHubSiteConfiguration";
			this.grpHubSiteConfiguration.Text = "Operational States";
			// 
			// lblDesc
			// 
			this.lblDesc.Location = new System.Drawing.Point(20, 24);
			this.lblDesc.Name = "lblDesc";
			this.lblDesc.Size = new System.Drawing.Size(195, 16);
			this.lblDesc.TabIndex = 7;
			this.lblDesc.Tag = "frmHSSConfigurationTxt_lblDesc";
			this.lblDesc.Text = "These settings will apply to both sites";
			// 
			// pnlConfigControls
			// 
			this.pnlConfigControls.Controls.Add(this.cbxHSSOperStates);
			this.pnlConfigControls.Controls.Add(this.lblLocalOperState);
			this.pnlConfigControls.Controls.Add(this.lblRemoteOperState);
			this.pnlConfigControls.Controls.Add(this.rbtnRemote);
			this.pnlConfigControls.Controls.Add(this.rbtnLocal);
			this.pnlConfigControls.Location = new System.Drawing.Point(13, 40);
			this.pnlConfigControls.Name = "pnlConfigControls";
			this.pnlConfigControls.Size = new System.Drawing.Size(415, 48);
			this.pnlConfigControls.TabIndex = 6;
			// 
			// cbxHSSOperStates
			// 
			this.cbxHSSOperStates.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
			this.cbxHSSOperStates.IsReadOnly = false;
			this.cbxHSSOperStates.Location = new System.Drawing.Point(8, 24);
			this.cbxHSSOperStates.Name = "cbxHSSOperStates";
			this.cbxHSSOperStates.Size = new System.Drawing.Size(200, 21);
			this.cbxHSSOperStates.TabIndex = 67;
			this.cbxHSSOperStates.Text = null;
			// 
			// lblLocalOperState
			// 
			this.lblLocalOperState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblLocalOperState.Location = new System.Drawing.Point(8, 24);
			this.lblLocalOperState.Name = "lblLocalOperState";
			this.lblLocalOperState.Size = new System.Drawing.Size(200, 21);
			this.lblLocalOperState.TabIndex = 66;
			this.lblLocalOperState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.lblLocalOperState.Visible = false;
			// 
			// lblRemoteOperState
			// 
			this.lblRemoteOperState.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
			this.lblRemoteOperState.Location = new System.Drawing.Point(209, 24);
			this.lblRemoteOperState.Name = "lblRemoteOperState";
			this.lblRemoteOperState.Size = new System.Drawing.Size(200, 21);
			this.lblRemoteOperState.TabIndex = 65;
			this.lblRemoteOperState.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
			this.lblRemoteOperState.Visible = false;
			// 
			// rbtnRemote
			// 
			this.rbtnRemote.BackColor = System.Drawing.SystemColors.ControlDark;
			this.rbtnRemote.Font = new System.Drawing.Font("Tahoma", 8.75F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rbtnRemote.ForeColor = System.Drawing.SystemColors.ControlLightLight;
			this.rbtnRemote.Location = new System.Drawing.Point(209, 6);
			this.rbtnRemote.Name = "rbtnRemote";
			this.rbtnRemote.Size = new System.Drawing.Size(200, 17);
			this.rbtnRemote.TabIndex = 63;
			this.rbtnRemote.UseVisualStyleBackColor = false;
			this.rbtnRemote.CheckedChanged += new System.EventHandler(this.RemoteRadioCheckedChanged);
			// 
			// rbtnLocal
			// 
			this.rbtnLocal.BackColor = System.Drawing.SystemColors.ControlDark;
			this.rbtnLocal.Font = new System.Drawing.Font("Tahoma", 8.725F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.rbtnLocal.ForeColor = System.Drawing.SystemColors.ControlLightLight;
			this.rbtnLocal.Location = new System.Drawing.Point(8, 6);
			this.rbtnLocal.Name = "rbtnLocal";
			this.rbtnLocal.Size = new System.Drawing.Size(200, 17);
			this.rbtnLocal.TabIndex = 62;
			this.rbtnLocal.UseVisualStyleBackColor = false;
			this.rbtnLocal.CheckedChanged += new System.EventHandler(this.LocalRadioCheckedChanged);
			// 
			// pnlBottom
			// 
			this.pnlBottom.BackColor = System.Drawing.SystemColors.Control;
			this.pnlBottom.Controls.Add(this.pnlHSSListView);
			this.pnlBottom.Controls.Add(this.btnCancel);
			this.pnlBottom.Controls.Add(this.btnOK);
			this.pnlBottom.Controls.Add(this.Line);
			this.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
			this.pnlBottom.Location = new System.Drawing.Point(0, 341);
			this.pnlBottom.Name = "pnlBottom";
			this.pnlBottom.Size = new System.Drawing.Size(450, 136);
			this.pnlBottom.TabIndex = 183;
			// 
			// pnlHSSListView
			// 
			this.pnlHSSListView.Location = new System.Drawing.Point(9, 49);
			this.pnlHSSListView.Name = "pnlHSSListView";
			this.pnlHSSListView.Size = new System.Drawing.Size(434, 82);
			this.pnlHSSListView.TabIndex = 173;
			// 
			// btnCancel
			// 
			this.btnCancel.BackColor = System.Drawing.Color.Transparent;
			this.btnCancel.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnCancel.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnCancel.Location = new System.Drawing.Point(376, 8);
			this.btnCancel.Name = "btnCancel";
			this.btnCancel.Size = new System.Drawing.Size(69, 24);
			this.btnCancel.TabIndex = 172;
			this.btnCancel.Tag = "genTxt_btnCancel";
			this.btnCancel.Text = "&Cancel";
			this.btnCancel.UseVisualStyleBackColor = false;
			this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
			// 
			// btnOK
			// 
			this.btnOK.BackColor = System.Drawing.Color.Transparent;
			this.btnOK.Cursor = System.Windows.Forms.Cursors.Default;
			this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.btnOK.ForeColor = System.Drawing.SystemColors.ControlText;
			this.btnOK.Location = new System.Drawing.Point(296, 8);
			this.btnOK.Name = "btnOK";
			this.btnOK.Size = new System.Drawing.Size(69, 24);
			this.btnOK.TabIndex = 171;
			this.btnOK.Tag = "genTxt_btnOk";
			this.btnOK.Text = "&OK";
			this.btnOK.UseVisualStyleBackColor = false;
			this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
			// 
			// Line
			// 
			this.Line.Enabled = false;
			this.Line.Location = new System.Drawing.Point(-3, 40);
			this.Line.Name = "Line";
			this.Line.Size = new System.Drawing.Size(462, 3);
			this.Line.TabIndex = 174;
			// 
			// pnlTop
			// 
			this.pnlTop.BackColor = System.Drawing.SystemColors.Control;
			this.pnlTop.Controls.Add(this.pnlOperStates);
			this.pnlTop.Controls.Add(this.grpHSSRFPStatus);
			this.pnlTop.Dock = System.Windows.Forms.DockStyle.Top;
			this.pnlTop.Location = new System.Drawing.Point(0, 0);
			this.pnlTop.Name = "pnlTop";
			this.pnlTop.Size = new System.Drawing.Size(450, 336);
			this.pnlTop.TabIndex = 182;
			// 
			// grpHSSRFPStatus
			// 
			this.grpHSSRFPStatus.BackColor = System.Drawing.SystemColors.Control;
			this.grpHSSRFPStatus.Controls.Add(this.pnlHSSRFPTable);
			this.grpHSSRFPStatus.Controls.Add(this.lblHSSChannelBandwidth);
			this.grpHSSRFPStatus.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.grpHSSRFPStatus.Location = new System.Drawing.Point(5, 112);
			this.grpHSSRFPStatus.Name = "grpHSSRFPStatus";
			this.grpHSSRFPStatus.Padding = new System.Windows.Forms.Padding(2);
			this.grpHSSRFPStatus.Size = new System.Drawing.Size(440, 180);
			this.grpHSSRFPStatus.TabIndex = 71;
			this.grpHSSRFPStatus.TabStop = false;
			this.grpHSSRFPStatus.Tag = "frmHSSConfigurationTxt_grpHSSRFPStatus";
			this.grpHSSRFPStatus.Text = "Radio Frame Pattern (RFP) Configuration";
			// 
			// pnlHSSRFPTable
			// 
			this.pnlHSSRFPTable.BackColor = System.Drawing.SystemColors.Control;
			this.pnlHSSRFPTable.Location = new System.Drawing.Point(3, 37);
			this.pnlHSSRFPTable.Margin = new System.Windows.Forms.Padding(0);
			this.pnlHSSRFPTable.Name = "pnlHSSRFPTable";
			this.pnlHSSRFPTable.Size = new System.Drawing.Size(424, 138);
			this.pnlHSSRFPTable.TabIndex = 174;
			// 
			// lblHSSChannelBandwidth
			// 
			this.lblHSSChannelBandwidth.Location = new System.Drawing.Point(6, 16);
			this.lblHSSChannelBandwidth.Name = "lblHSSChannelBandwidth";
			this.lblHSSChannelBandwidth.Size = new System.Drawing.Size(288, 21);
			this.lblHSSChannelBandwidth.TabIndex = 71;
			this.lblHSSChannelBandwidth.Tag = "frmHSSConfigurationTxt_lblHSSChannelBandwidth";
			this.lblHSSChannelBandwidth.Text = "Channel Bandwidth (MHz)";
			this.lblHSSChannelBandwidth.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			// 
			// lblRFPNote
			// 
			this.lblRFPNote.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
			this.lblRFPNote.Image = ((System.Drawing.Image)(resources.GetObject("lblRFPNote.Image")));
			this.lblRFPNote.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.lblRFPNote.Location = new System.Drawing.Point(8, 298);
			this.lblRFPNote.Name = "lblRFPNote";
			this.lblRFPNote.Size = new System.Drawing.Size(424, 21);
			this.lblRFPNote.TabIndex = 181;
			this.lblRFPNote.Text = "                                                                                                                                            ";
			this.lblRFPNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
			this.lblRFPNote.TooltipText = "";
			// 
			// hssOverTheEthAddOnPannel
			// 
			this.hssOverTheEthAddOnPannel.DiscoveryOptionsList = ((System.Collections.Generic.List<string>)(resources.GetObject("hssOverTheEthAddOnPannel.DiscoveryOptionsList")));
			this.hssOverTheEthAddOnPannel.Location = new System.Drawing.Point(2, 342);
			this.hssOverTheEthAddOnPannel.Name = "hssOverTheEthAddOnPannel";
			this.hssOverTheEthAddOnPannel.Size = new System.Drawing.Size(443, 166);
			this.hssOverTheEthAddOnPannel.TabIndex = 185;
			this.hssOverTheEthAddOnPannel.Visible = false;
			// 
			// frmHSSConfiguration
			// 
			this.AcceptButton = this.btnOK;
			this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
			this.CancelButton = this.btnCancel;
			this.ClientSize = new System.Drawing.Size(450, 477);
			this.Controls.Add(this.lblRFPNote);
			this.Controls.Add(this.pnlBottom);
			this.Controls.Add(this.pnlTop);
			this.Controls.Add(this.hssOverTheEthAddOnPannel);
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
			this.HelpButton = false;
			this.Name = "frmHSSConfiguration";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
			this.Tag = "frmHSSConfigurationTitle";
			this.Text = "Hub Site Configuration";
			this.Load += new System.EventHandler(this.frmHSSConfiguration_Load);
			this.pnlOperStates.ResumeLayout(false);
			this.grpHubSiteConfiguration.ResumeLayout(false);
			this.pnlConfigControls.ResumeLayout(false);
			this.pnlBottom.ResumeLayout(false);
			this.pnlTop.ResumeLayout(false);
			this.grpHSSRFPStatus.ResumeLayout(false);
			this.ResumeLayout(false);
		}
		#endregion
	}
}
