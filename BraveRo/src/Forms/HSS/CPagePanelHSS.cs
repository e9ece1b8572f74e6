/*
 * A wizard page for HSS settings. It reads HSS support and operating state for the local and
 * remote sites from Link, shows a status list, and offers an enable checkbox and a button that
 * opens frmHSSConfiguration as a modal dialog. InitPageData must run first: it resets the flags,
 * rebuilds the status list, sets the checkbox from the current site states and records that value
 * in IsHSSEnabled as a baseline. The checkbox handler compares against that baseline to update the
 * wizard buttons, and ResetFlags moves the baseline after a successful apply. The dialog reference
 * and its opened flag are shared by btnConfigHSS_Click and CloseHssConfigurationDialog.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using BraveRo.Forms;
using WmuxCommonCS;
using WmuxBusinessLogic;
using BraveRo.Interfaces;
using WmuxCommonCS;

namespace BraveRo.Forms.HSS
{
	//this class inherits sub wizard frame which is designed to work as a sub wizard
	public partial class CPagePanelHSS: CPagePanel, IContextHelp
	{
		//members and properties
		private frmHSSConfiguration           m_frmConfigHSSRef;
		private bool                          m_frmConfigHSSIsOpened;
		private const int                     HSS_POLL_TIMER_INTERVAL = 1497;
		public const int                      HSS_RFP_UPDATE_TIMEOUT = 14;
		public const int                      HSS_RFP_MIN_CHANGE_TIME = 5;
		public const int                      HSS_RFP_MAX_CHANGE_TIME = 12;
		public const int                      HSS_RFP_START_TIME = 2;
		
		public bool HSSConfigurationChanged
		{
			get;
			set;
		}

		public bool TxDisabled
		{
			get;
			set;
		}

		public bool HSSResyncTxDisabled
		{
			get;
			set;
		}

		public bool IsHSSEnabled
		{
			get;
			set;
		}

		public bool IsHSSOperationStateDirty
		{
			get;
			private set;
		}

		public bool IsHSSRfpDirty
		{
			get;
			private set;
		}

		public int InstallCounter
		{
			get;
			set;
		}

		public bool ResyncOn
		{
			get;
			set;
		}

		public bool HSSRfpValueChanged
		{
			get;
			set;
		}

		public int RFPUpdateCounter
		{
			get;
			set;
		}

		public GlobalConsts.eHSSExtPulseTypes CurrentRFPValue
		{
			get;
			set;
		}

		public bool HSSSupportedLocal
		{
			get
			{
				// False when no local product id is known, so a missing id reads as unsupported
				// rather than throwing.
				return Link.LocalProductId != null && Link.LocalProductId.HSSSupported;
			}
		}

		public bool IsHssPtpSupportedLocal
		{
			get
			{
				return Link.LocalProductId != null && Link.LocalProductId.HssOverTheEthernetSupported;
			}
		}

		public bool HSSSupportedRemote
		{
			get
			{
				return Link.RemoteProductId != null && Link.RemoteProductId.HSSSupported;
			}
		}

		public bool IsHssPtpSupportedRemote
		{
			get
			{
				return Link.RemoteProductId != null && Link.RemoteProductId.HssOverTheEthernetSupported;
			}
		}

		public bool LocalHSSActive
		{
			get
			{
				// Active means the reflector and its HSSState both exist and the state is anything
				// other than Other.
				return Link.LocalSiteReflector != null && Link.LocalSiteReflector.HSSState != null &&
					  Link.LocalSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Other;
			}
		}

		public bool RemoteHSSActive
		{
			get
			{
				return Link.RemoteSiteReflector != null && Link.RemoteSiteReflector.HSSState != null &&
					  Link.RemoteSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Other;
			}
		}

		public bool IsHsmDataVisible
		{
			get
			{
				// LocalHSSActive is evaluated first, so HSSState is only dereferenced once it is
				// known to be non-null. True when either site supports HSS over Ethernet and is
				// running as ManualSyncMaster.
				return (IsHssPtpSupportedLocal
					   && LocalHSSActive
					   && Link.LocalSiteReflector.HSSState.CurrentOperatingState == 
							GlobalConsts.eHSSOperatingStates.ManualSyncMaster)
					   ||
					   (IsHssPtpSupportedRemote
					   && RemoteHSSActive
					   && Link.RemoteSiteReflector.HSSState.CurrentOperatingState == 
							GlobalConsts.eHSSOperatingStates.ManualSyncMaster);
			}
		}

		public bool IsHscDataVisible
		{
			get
			{
				// Same pattern as IsHsmDataVisible, but matches a site running as ManualSyncSlave
				// or AutoSyncMaster.
				return (IsHssPtpSupportedLocal
					   && LocalHSSActive
					   && (Link.LocalSiteReflector.HSSState.CurrentOperatingState == 
							GlobalConsts.eHSSOperatingStates.ManualSyncSlave
						   || Link.LocalSiteReflector.HSSState.CurrentOperatingState == 
							GlobalConsts.eHSSOperatingStates.AutoSyncMaster))
					   ||
					   (IsHssPtpSupportedRemote
					   && RemoteHSSActive
					   && (Link.RemoteSiteReflector.HSSState.CurrentOperatingState == 
							GlobalConsts.eHSSOperatingStates.ManualSyncSlave
						   || Link.RemoteSiteReflector.HSSState.CurrentOperatingState == 
							GlobalConsts.eHSSOperatingStates.AutoSyncMaster));
			}
		}

		public bool HSSP2SupportedMaster
		{
			get
			{
				// The local reflector's master community type picks which product id to consult:
				// CommunityA uses the local product and CommunityB the remote product; any other
				// type yields false.
				if (Link.LocalSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.CommunityA)
				{
					return Link.LocalProductId != null && Link.LocalProductId.HSSP2Supported;
				}
				else if (Link.LocalSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.CommunityB)
				{
					return Link.RemoteProductId != null && Link.RemoteProductId.HSSP2Supported;
				}
				else
				{
					return false;
				}
			}
		}

		#region construction
		//constructor
		public CPagePanelHSS(object hook)
		{   
			// The flags are cleared before InitializeComponent, so they already hold defaults when
			// the controls are built.
			HSSResyncTxDisabled = false;
			TxDisabled = false;
			HSSConfigurationChanged = false;

			RFPUpdateCounter = 0;
			HSSRfpValueChanged = false;

			// Master slave change variables
			InstallCounter = 0;
			ResyncOn = false;

			InitializeComponent();
			UIMethods.ApplyCultureToForm(this);

			// With the parameterless constructor the hook is null, and the cast of null leaves the
			// manager reference null.
			m_pSubWizardMgr = (ISubWizardMgr)hook;
			this.pnlBase.DockPadding.All = 0;

			AddHandlers();

			m_disposed = false;
		}

		public CPagePanelHSS() : this(null)
		{  
		}//default constructor
		#endregion construction

		#region events
		//handlers
		protected override void AddHandlers()
		{
			try
			{
				this.chkHSSEnabled.CheckedChanged	 += new System.EventHandler(chkHSSEnabled_CheckedChanged);
				this.btnConfigHSS.Click			        += new EventHandler(btnConfigHSS_Click);
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}//catch
		}

		protected override void RemoveHandlers()
		{
			try
			{
				// Removing a freshly created delegate works because delegates compare equal by
				// target and method; the null checks cover controls that were never created.
				if (this.chkHSSEnabled != null)
					this.chkHSSEnabled.CheckedChanged	 -= new System.EventHandler(chkHSSEnabled_CheckedChanged);
				if (this.btnConfigHSS != null)
					this.btnConfigHSS.Click			         -= new EventHandler(btnConfigHSS_Click);
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}//catch
		}
		#endregion events

		#region event handlers
		/// <summary>
		/// Reports which sites support HSS. For example, local-only support gives Local. When
		/// neither site supports it, or an exception occurs, the result is LocalAndRemote.
		/// </summary>
		protected GlobalConsts.eSites CheckIfHssSupported()
		{
			try
			{
				if ((HSSSupportedLocal) && (HSSSupportedRemote))
				{
					return GlobalConsts.eSites.LocalAndRemote;
				}

				if (HSSSupportedLocal)
				{
					return GlobalConsts.eSites.Local;
				}

				if (HSSSupportedRemote)
				{
					return GlobalConsts.eSites.Remote;
				}

				return GlobalConsts.eSites.LocalAndRemote;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return GlobalConsts.eSites.LocalAndRemote;
			}
		}

		/// <summary>
		/// True if at least one supported site with a known HSS state is in ManualSyncMaster,
		/// ManualSyncSlave or AutoSyncMaster. Any other state or a missing reflector counts as
		/// disabled for that site.
		/// </summary>
		private bool GetHSSEnabled()
		{
			bool localConfigPageEnabled = false;
			bool remoteConfigPageEnabled = false;

			try
			{
				if (HSSSupportedLocal && (null != Link.LocalSiteReflector) && null != Link.LocalSiteReflector.HSSState)
				{
					switch (Link.LocalSiteReflector.HSSState.CurrentOperatingState)
					{
						case GlobalConsts.eHSSOperatingStates.ManualSyncMaster:
						case GlobalConsts.eHSSOperatingStates.ManualSyncSlave:
						case GlobalConsts.eHSSOperatingStates.AutoSyncMaster:
							localConfigPageEnabled = true;
							break;
						default:
							localConfigPageEnabled = false;
							break;
					}
				}

				if (HSSSupportedRemote && (null != Link.RemoteSiteReflector) && null != Link.RemoteSiteReflector.HSSState)
				{
					switch (Link.RemoteSiteReflector.HSSState.CurrentOperatingState)
					{
						case GlobalConsts.eHSSOperatingStates.ManualSyncMaster:
						case GlobalConsts.eHSSOperatingStates.ManualSyncSlave:
						case GlobalConsts.eHSSOperatingStates.AutoSyncMaster:
							remoteConfigPageEnabled = true;
							break;
						default:
							remoteConfigPageEnabled = false;
							break;
					}
				}

				return (localConfigPageEnabled || remoteConfigPageEnabled);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}
		}
		#endregion event handlers

		#region ICollectData implementation
		public override bool InitPageData()
		{  
			try
			{
				base.InitPageData();

				GlobalConsts.eSites eSitesed = CheckIfHssSupported();

				this.HSSConfigurationChanged = false;

				TxDisabled = false;
				HSSResyncTxDisabled = false;

				// HSS Status List updates
				ctlHSSStatusList hssStList = new ctlHSSStatusList();
				// Each call builds a new status list and clears the group box first, so repeated
				// initialisation replaces the list instead of stacking copies.
				hssStList.InitHSSStatusList(GlobalConsts.eSites.LocalAndRemote, eSitesed);
				grpHSSCurrentStatus.Controls.Clear();
				hssStList.Dock = DockStyle.Fill;
				grpHSSCurrentStatus.Controls.Add(hssStList);

				// The baseline is cleared before the checkbox is set. Any CheckedChanged raised by
				// the next assignment is therefore compared against false, and the baseline is
				// then taken from the checkbox.
				this.IsHSSEnabled = false;
				this.chkHSSEnabled.Checked = this.GetHSSEnabled();
				this.IsHSSEnabled = this.chkHSSEnabled.Checked;
				IsHSSOperationStateDirty = false;
				IsHSSRfpDirty = false;

				// If the master reflector or its HSS state is null, the exception is logged and
				// the method returns false.
				CurrentRFPValue = Link.MasterSiteReflector.HSSState.ExternalPulseType;

				return true;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}
		}//InitPageData

		/// <summary>
		/// Overridable hook that applies the dialog's Ethernet settings. Here it always succeeds,
		/// and its result decides whether btnConfigHSS_Click goes on to notify the wizard manager.
		/// </summary>
		protected virtual bool SetHssEhtConfig(bool isMasterSlaveSwiched, IHssEthernetConfigData hssEthConfigData)
		{
			return true;
		}

		public override bool ValidatePageData()
		{
			// Returns the inherited m_isDirty flag as the validation result rather than checking
			// field contents.
			return m_isDirty;
		}//ValidatePageData
		#endregion ICollectData implementation

		#region additional event handlers
		private void chkHSSEnabled_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				// The configure button is only usable while the checkbox is ticked.
				btnConfigHSS.Enabled = chkHSSEnabled.Checked;

				// A change from the baseline passes the inverse of the check state as the third
				// argument. For example, baseline true and the box unticked gives (this, true,
				// true, true); baseline false and the box ticked gives (this, true, false, true).
				// An unchanged ticked box makes no call.
				if (chkHSSEnabled.Checked != this.IsHSSEnabled)
				{
					// no question asked when there was a change
					SubWizardMgr.UpdateWizardButtons(this, true, !chkHSSEnabled.Checked, true);
				}
				else if (chkHSSEnabled.Checked == false)
				{
					SubWizardMgr.UpdateWizardButtons(this, true, true, true);
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}//chkHSSEnabled_CheckedChanged

		private void btnConfigHSS_Click(object sender, EventArgs e)
		{  
			try
			{
				GlobalConsts.eSites HSSSupporteding = CheckIfHssSupported();

				// Open HSS Configuration dialog
				m_frmConfigHSSRef = new frmHSSConfiguration(HSSSupporteding, false);
				// The flag is raised before ShowDialog so CloseHssConfigurationDialog can close
				// the dialog while it is still modal.
				m_frmConfigHSSIsOpened = true;
				IsHSSOperationStateDirty = false;
				IsHSSRfpDirty = false;

				DialogResult res = m_frmConfigHSSRef.ShowDialog();

				// The desired states and dirty flags are read after the dialog returns but before
				// Dispose, whatever button closed it.
				GlobalConsts.eHSSOperatingStates desiredHSSOperStateLocal  = m_frmConfigHSSRef.DesiredOperStateLocal;
				GlobalConsts.eHSSOperatingStates desiredHSSOperStateRemote = m_frmConfigHSSRef.DesiredOperStateRemote;
				GlobalConsts.eHSSExtPulseTypes   desiredRFPState           = m_frmConfigHSSRef.DesiredRFPState;

				IsHSSOperationStateDirty = m_frmConfigHSSRef.IsOperStateDirty;
				IsHSSRfpDirty = m_frmConfigHSSRef.IsRFPStateDirty;
				bool isMasterSlaveSwiched = HssHelper.IsMasterSwitchNeeded(
					desiredHSSOperStateLocal, desiredHSSOperStateRemote);

				IHssEthernetConfigData hssEthConfigData = m_frmConfigHSSRef.HssEthConfigData;
				
				// The reference is disposed and nulled whatever the result, so
				// CloseHssConfigurationDialog sees no open dialog afterwards.
				m_frmConfigHSSRef.Dispose();
				m_frmConfigHSSRef = null;

				m_frmConfigHSSIsOpened = false;

				// OK select in HSS dialog
				if (res == DialogResult.OK)
				{
					// set eth config
					var result = SetHssEhtConfig(isMasterSlaveSwiched, hssEthConfigData);
					
					// On failure the wizard manager is not notified, but the dirty flags keep the
					// values the dialog reported.
					if (!result)
					{
						ErrorLogger.addToLog("ERROR - SetHssEhtConfig failed", "HSS Page");

						return;
					}

					// The manager is notified only for OK and only when the operating state or the
					// RFP setting actually changed.
					if (IsHSSOperationStateDirty || IsHSSRfpDirty)
					{
						SubWizardMgr.HSSConfigurationChanged(desiredHSSOperStateLocal, 
							desiredHSSOperStateRemote, desiredRFPState);
					}
				}
			}	//try
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				m_frmConfigHSSIsOpened = false;
			}//catch
		}//btnConfigHSS_Click

		/// <summary>
		/// Clicking the label moves focus to the label itself.
		/// </summary>
		private void lblHSSManualConfigTitle_MouseClick(object sender, MouseEventArgs e)
		{
			((Control)sender).Focus();
		}
		#endregion additional event handlers

		#region methods
		/// <summary>
		/// Each present reflector is asked for its alerts for the Disabled state, and local alerts
		/// are added before remote ones. Only a non-empty list is registered under eWizardHSS and
		/// prompted with owner, and the prompt's answer is returned. No alerts gives true; an
		/// exception gives false.
		/// </summary>
		public bool CheckForHssAlerts(ref object owner)
		{
			try
			{
				// Check Local, Remote alerts
				List<CAlertObj> AlertMessagesLocal = null;
				List<CAlertObj> AlertMessagesRemote = null;
				List<CAlertObj> AlertMessages       = null;
				bool     bProceed = true;

				if (Link.LocalSiteReflector != null)
				{
					AlertMessagesLocal = Link.LocalSiteReflector.getHSSAlertMessages(
						GlobalConsts.eHSSOperatingStates.Disabled);
				}

				if (Link.RemoteSiteReflector != null)
				{
					AlertMessagesRemote = Link.RemoteSiteReflector.getHSSAlertMessages(
						GlobalConsts.eHSSOperatingStates.Disabled);
				}

				AlertMessages = new List<CAlertObj>();

				if ((AlertMessagesLocal != null) && (AlertMessagesLocal.Count > 0))
				{
					AlertMessages.AddRange(AlertMessagesLocal);
				}

				if ((AlertMessagesRemote != null) && (AlertMessagesRemote.Count > 0))
				{
					AlertMessages.AddRange(AlertMessagesRemote);
				}

				if (AlertMessages.Count > 0)
				{
					AlertsManager.AddAlerts(AlertsManager.eSenders.eWizardHSS, AlertMessages);
					bProceed = AlertsManager.PromptAlerts(AlertsManager.eSenders.eWizardHSS, owner);
				}

				return bProceed;
			}	//try
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}//catch
		}

		public void CloseHssConfigurationDialog()
		{
			try
			{
				// Does nothing unless the configure dialog is currently shown.
				if (!m_frmConfigHSSIsOpened || (null == m_frmConfigHSSRef))
				{
					return;
				}

				m_frmConfigHSSIsOpened = false;
				// Closing the modal form makes ShowDialog return inside btnConfigHSS_Click, which
				// then reads and disposes it.
				m_frmConfigHSSRef.Close();
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		public void ResetFlags(bool succeed)
		{
			try
			{
				// Only a successful apply moves the baseline to the checkbox value. After a
				// failure, later checkbox changes are still compared with the old state.
				if (succeed)
				{
					this.IsHSSEnabled = this.chkHSSEnabled.Checked;
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}
		#endregion methods

		#region interface CControl implementation
		public string ContextHelpID
        {
            get
            {
                // Uses the control's Name, which the designer sets to the class name.
                return this.Name;
            }
        }//ContextHelpID
		#endregion interface CControl implementation
	}//CPagePanelHSS
}//namespace
