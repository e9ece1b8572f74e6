/*
 * Provides a Windows Forms control that extends ctlAntennaGain for one site of a link. It shows
 * and edits the antenna connection type (External or Integrated), the antenna type, antenna gain,
 * feeder loss and the required Tx power, and displays current Tx power and an RSS balance note.
 * InitData picks the local or remote site reflector and product id, loads values through
 * RefreshData and RefreshDesiredTxPower, sets visibility and enabled state, then attaches
 * handlers. While values are loaded, m_manualChange is false so that Changed fires only for user
 * edits. updateInitial then records baselines for IsDirty, and setValuesToTarget writes only the
 * dirty fields and sends them with a single setObjData call.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

using WmuxCommonCS;
using WmuxBusinessLogic;

namespace BraveRo
{
    /// <summary>
    /// Inherits nmAntennaGain, nmFeederLoss, nmMaxEIRP, nmEIRP, their labels, grAntennaParams,
    /// m_manualChange and the reflector reference from ctlAntennaGain. This class adds the
    /// connection-type radio buttons, the antenna-type combo, the Tx-power group and the RSS
    /// balance note.
    /// </summary>
    public class ctlAntennaGain2000 : ctlAntennaGain
    {
        #region Public Enums
        /// <summary>
        /// Delegate to represent the antenna new value that change event is  raised.
        /// </summary>
        /// <param name="sender">ctlAntennaGain control.</param>
        /// <param name="e">EventArgs.</param>
        public delegate void ChangeEventHandler(object sender, EventArgs e);

        #endregion Public Enums

        #region Public Events
        /// <summary>
        /// Event which is signaled whenever the data on the control changed
        /// </summary>
        public event ChangeEventHandler Changed;
        #endregion Public Events

        #region Private Members
        /// <summary>
        /// Set by InitData for the chosen site. TxNoTransmitting, EnableAntennaType and RefreshData
        /// read its flags, so InitData must run before any of them.
        /// </summary>
        private CProductID m_productId;
        /// <summary>
        /// True when External is the chosen connection. It decides whether gain, loss and type are
        /// editable and which connection type setValuesToTarget writes.
        /// </summary>
        private bool m_externalAntenna;
        private CComboBox cbAntennaType;
        private System.Windows.Forms.Label lblCurTxPowerPerRadionVal;
        private System.Windows.Forms.Label lblCurTxPower;
        private CNumericUpDown udTxPower;
        private System.Windows.Forms.Label lblTxPower;
        private System.Windows.Forms.Label lblAntennaType;
        private System.Windows.Forms.Label lblTxPowerCurrentUnit;
        private System.Windows.Forms.Label lblTxPowerPerRadionUnit;
        private System.Windows.Forms.Label lblCurTxPowerTotalVal;
        private System.Windows.Forms.Label lblTotalTxPower;
        private System.Windows.Forms.Label lblTxPowerDesiredUnit;
        private System.Windows.Forms.ErrorProvider errorProvider1;
        private System.Windows.Forms.Label lblRSSBalanceIcon;
        private System.Windows.Forms.GroupBox grAntennaType;
        private System.Windows.Forms.GroupBox grTxPower;
        private System.Windows.Forms.Label lblRSSBalance;
        private System.Windows.Forms.Label lblConnectionType;
        private CRadioButton rbtnIntegrated;
        private CRadioButton rbtnExternal;
        private System.Windows.Forms.Panel pnlEmbeddedAntenna;
        /// <summary>
        /// Becomes true the first time an empty note shrinks the layout, so later empty notes hide
        /// the labels without shifting controls again.
        /// </summary>
        private bool m_rssBalanceCollapsed;
        #endregion Private Members

        #region Constructor
        /// <summary>
        /// Default contructor, initilize the components.
        /// </summary>
        public ctlAntennaGain2000():base()
        {
            // The constructor attaches no handlers of its own; InitData attaches them through
            // AddEvents after values are loaded.
            InitializeComponent();
            // Runs after InitializeComponent so that the child controls it walks already exist.
            UIMethods.ApplyCultureToForm(this);
		}
        #endregion Constructor

        #region Private Methods

        #region Handle inner controls
        /// <summary>
        /// Shows or hides every inherited antenna-parameter input, its unit label and
        /// grAntennaParams together. InitData calls it with the site's antenna-support flag.
        /// </summary>
        private void MakeVisibleAntennaFeature(bool p_isVisible)
        {
            try
            {
                this.nmAntennaGain.Visible = p_isVisible;
                this.nmFeederLoss.Visible = p_isVisible;
                this.nmMaxEIRP.Visible = p_isVisible;
                this.nmEIRP.Visible = p_isVisible;
                this.lblAntennaGain.Visible = p_isVisible;
                this.lblFeederLosses.Visible = p_isVisible;
                this.lblFeederUnit.Visible = p_isVisible;
                this.lblAntennaUnit.Visible = p_isVisible;
                this.lblMaxEIRP.Visible = p_isVisible;
                this.lblMaxEIRPUnit.Visible = p_isVisible;
                this.lblEIRP.Visible = p_isVisible;
                this.EIRP.Visible = p_isVisible;
                this.grAntennaParams.Visible = p_isVisible;
            }
            catch (Exception ex)
            {
                // Exceptions are logged and swallowed here, as in the other methods of this class,
                // so a failure leaves the controls partly updated instead of propagating.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Unlike the other handlers, this one passes the combo box as sender instead of this
        /// control.
        /// </summary>
        private void cbAntennaType_SelectedIndexChanged(object sender, EventArgs e)
        {
            // m_manualChange is false while RefreshData fills the combo, so repopulating the items
            // does not notify listeners.
            if (this.m_manualChange && this.Changed != null)
            {
                this.Changed.Invoke(sender, new AntennaEventArgs(false, true));
            }
        }

        private void udTxPower_ValueChanged(object sender, EventArgs e)
        {
            if (this.m_manualChange && this.Changed != null)
            {
                // Marks the change as coming from the required Tx power input.
                this.Changed.Invoke(this, new AntennaEventArgs(true, false));
            }
        }
        
        /// <summary>
        /// UpdateRSSBalance calls this after setting the note text, on both its success and failure
        /// paths, so the layout follows whatever text the label holds.
        /// </summary>
        private void ajustRSSBalanceView()
        {
            try
            {
                // An empty note hides the icon and text, halves grAntennaType and moves every
                // control below it up by that amount. The group is halved and the controls are
                // shifted only once.
                if (lblRSSBalance.Text == String.Empty)
                {

                    // Computed before the collapsed check. With the designer height of 140 this
                    // gives 70: grAntennaType becomes 70 high, grTxPower moves from 140 to 70 and
                    // grAntennaParams from 240 to 170.
                    int height = this.grAntennaType.Height / 2;
                    lblRSSBalanceIcon.Visible = false;
                    lblRSSBalance.Visible = false;
                    // Already collapsed: the labels are hidden again but nothing moves.
                    if (m_rssBalanceCollapsed)
                    {
                        return;
                    }
                    m_rssBalanceCollapsed = true;
                    this.grAntennaType.Height = height;
                    // The inherited gain, loss and EIRP controls are direct children of this
                    // control, not of grAntennaParams, as the SetChildIndex calls show. Each one
                    // must therefore be moved by the same amount as the group to stay inside it.
                    this.grTxPower.Top = this.grTxPower.Top - height;
                    this.grAntennaParams.Top = this.grAntennaParams.Top - height;
                    this.lblAntennaGain.Top = this.lblAntennaGain.Top - height;
                    this.lblAntennaUnit.Top = this.lblAntennaUnit.Top - height;
                    this.lblEIRP.Top = this.lblEIRP.Top - height;
                    this.lblFeederLosses.Top = this.lblFeederLosses.Top - height;
                    this.lblFeederUnit.Top = this.lblFeederUnit.Top - height;
                    this.lblMaxEIRP.Top = this.lblMaxEIRP.Top - height;
                    this.lblMaxEIRPUnit.Top = this.lblMaxEIRPUnit.Top - height;
                    this.nmAntennaGain.Top = this.nmAntennaGain.Top - height;
                    this.nmEIRP.Top = this.nmEIRP.Top - height;
                    this.nmFeederLoss.Top = this.nmFeederLoss.Top - height;
                    this.nmMaxEIRP.Top = this.nmMaxEIRP.Top - height;
                    this.EIRP.Top = this.EIRP.Top - height;
                }
                else
                {
                    // A non-empty note only makes the icon and text visible; sizes and positions
                    // are not restored.
                    lblRSSBalanceIcon.Visible = true;
                    lblRSSBalance.Visible = true;
                }

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Hides the Tx power inputs and readouts instead of disabling them. The unit labels are
        /// children of grTxPower, so they disappear with the group. RefreshDesiredTxPower calls
        /// this when the reflector reports Tx power as not enabled.
        /// </summary>
        private void disableTxPowerSection()
        {
            try
            {
                this.udTxPower.Visible = false;
                this.lblTxPower.Visible = false;
                this.lblCurTxPower.Visible = false;
                this.lblCurTxPowerPerRadionVal.Visible = false;
                this.lblCurTxPowerTotalVal.Visible = false;
                this.grTxPower.Visible = false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion Handle inner controls

        #region Event Handle

        /// <summary>
        /// Attach the event handlers of the inner controls.
        /// </summary>
        protected override void AddEvents()
        {
            try
            {
                // Base handlers are attached first, then the handlers specific to this control.
                base.AddEvents();
                this.cbAntennaType.SelectedIndexChanged += new EventHandler(cbAntennaType_SelectedIndexChanged);
                this.udTxPower.ValueChanged += new EventHandler(udTxPower_ValueChanged);
                this.nmFeederLoss.ValueChanged += new EventHandler(this.nmFeederLoss_ValueChanged);
                // Both radio buttons share one handler. When checking one unchecks the other, it
                // can run once per button, and it reads rbtnExternal.Checked each time.
                this.rbtnExternal.CheckedChanged += new EventHandler(rbtnExternalIntegrated_CheckedChanged);
                this.rbtnIntegrated.CheckedChanged += new EventHandler(rbtnExternalIntegrated_CheckedChanged);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void rbtnExternalIntegrated_CheckedChanged(object sender, EventArgs e)
        {
            // The chosen connection is read only from rbtnExternal; any state in which it is
            // unchecked counts as Integrated.
            if (this.rbtnExternal.Checked)
            {
                this.m_externalAntenna = true;
            }
            else
            {
                this.m_externalAntenna = false;
            }
            
            // Applied even when m_manualChange is false, so the radio-button setting made in
            // RefreshData also updates which inputs are editable.
            EnableConfigurationOnExternal();
            
            if (this.m_manualChange && this.Changed != null)
            {
                this.Changed.Invoke(this, new AntennaEventArgs(false, false));
            }

        }

        /// <summary> 
        /// Remove event handlers.
        /// </summary>
        protected override void RemoveEvents()
        {
            try
            {
                base.RemoveEvents();
                // Null checks guard the case where the children were never created before
                // disposal.
                if (this.cbAntennaType != null)
                {
                    this.cbAntennaType.SelectedIndexChanged -= new EventHandler(cbAntennaType_SelectedIndexChanged);
                }
                if (this.udTxPower != null)
                {
                    this.udTxPower.ValueChanged -= new EventHandler(udTxPower_ValueChanged);
                }
                this.rbtnExternal.CheckedChanged -= new EventHandler(rbtnExternalIntegrated_CheckedChanged);
                this.rbtnIntegrated.CheckedChanged -= new EventHandler(rbtnExternalIntegrated_CheckedChanged);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Override Numeric update ejections of the base class, and add the raising of an event
        /// if needed.
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void nmAntennaGain_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                // Base handling runs first so that its updates are done before Changed listeners
                // are notified.
                base.nmAntennaGain_ValueChanged(sender, e);

                if (this.m_manualChange && this.Changed != null)
                {
                    this.Changed.Invoke(this, new AntennaEventArgs(false, false));
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        protected override void nmFeederLoss_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                // Same order as the gain handler: base work first, then the notification if the
                // change came from the user.
                base.nmFeederLoss_ValueChanged(sender, e);
                if (this.m_manualChange && this.Changed != null)
                {
                    this.Changed.Invoke(this, new AntennaEventArgs(false, false));
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion Event Handle

        #endregion Private Methods

        #region Public Methods
        /// <summary>
        /// Initialize the intial values of the control elements.
        /// </summary>
        public override void updateInitial()
        {
            try
            {
                // Each child's IsDirty is measured against the value recorded here. RefreshData
                // calls this at its end, so freshly loaded data counts as unchanged.
                this.nmAntennaGain.UpdateInitialValue(this.nmAntennaGain.Value);
                this.nmFeederLoss.UpdateInitialValue(this.nmFeederLoss.Value);
                this.udTxPower.UpdateInitialValue(this.udTxPower.Value);
                this.cbAntennaType.updateInitialValue(this.cbAntennaType.Text);
                this.rbtnExternal.UpdateInitialValue(this.rbtnExternal.Checked);
                this.rbtnIntegrated.UpdateInitialValue(this.rbtnIntegrated.Checked);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// get the value of the readonly mode.
        /// </summary>
        public override bool ReadOnlyMode
        {
            get
            {
                // The read-only state is derived from nmAntennaGain alone.
                return (!(this.nmAntennaGain.Enabled));
            }
            set
            {
                // The radio buttons and pnlEmbeddedAntenna are not affected. A later
                // EnableConfigurationOnExternal call sets gain, loss and type enabled again from
                // m_externalAntenna.
                this.nmAntennaGain.Enabled = !value;
                this.nmFeederLoss.Enabled = !value;
                this.udTxPower.Enabled = !value;
                this.cbAntennaType.Enabled = !value;
            }
        }

        /// <summary>
        /// Binds the control to the reflection object of the given site and fills it.
        /// </summary>
        /// <param name="p_community"></param>.
        /// <param name="p_isAntennaSupported"></param>.
        /// <param name="p_AntennaExternal"></param>.
        /// <returns></returns>
        public override bool InitData(GlobalConsts.eCommunityType p_community, bool p_isAntennaSupported,
            bool p_AntennaExternal)
        {
            try
            {
                // Seeds the connection flag. For products where GbeSupported is true, RefreshData
                // replaces it with the value derived from the reflector.
                this.m_externalAntenna = p_AntennaExternal;
                // LOCAL_COMM binds the local reflector and product id. Every other community value
                // binds the remote ones.
                if (p_community == GlobalConsts.eCommunityType.LOCAL_COMM)
                {
                    this.m_ODUReflectionObjRef = Link.LocalSiteReflector;
                    this.m_productId = Link.LocalProductId;
                }
                else
                {
                    this.m_ODUReflectionObjRef = Link.RemoteSiteReflector;
                    this.m_productId = Link.RemoteProductId;
                }

                this.m_currentTxPower = this.m_ODUReflectionObjRef.TotalTxPower;
                // RefreshData can return early when the current power is below TxNoTransmitting.
                // In that case the radio buttons, combo and gain inputs keep their previous or
                // designer values.
                RefreshData(p_isAntennaSupported);

                // Runs whether or not RefreshData returned early, so the Tx power range is always
                // loaded from the reflector.
                this.RefreshDesiredTxPower();
                MakeVisibleAntennaFeature(p_isAntennaSupported);
                
                // The designer starts pnlEmbeddedAntenna disabled. Only GbE-capable products whose
                // connection type is INTEGRATED or EMBEDDED get it enabled here.
                if((this.m_productId.GbeSupported) == true)
                {
                    if(this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.INTEGRATED
                        || this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.EMBEDDED)
                    {
                        this.pnlEmbeddedAntenna.Enabled = true;
                    }
                }

                // Runs after RefreshData so the enabled state matches the final value of
                // m_externalAntenna.
                EnableConfigurationOnExternal();
                // Handlers are attached last, after all values are in place.
                AddEvents();

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // Any exception during binding makes InitData report failure.
                return false;
            }
        }

        /// <summary>
        /// Gain, feeder loss and antenna type are editable only for an external antenna, and
        /// disabled otherwise.
        /// </summary>
        private void EnableConfigurationOnExternal()
        {
            if (this.m_externalAntenna == true)
            {
                this.nmAntennaGain.Enabled = true;
                this.nmFeederLoss.Enabled = true;
                this.cbAntennaType.Enabled = true;
            }
            else
            {
                this.nmAntennaGain.Enabled = false;
                this.nmFeederLoss.Enabled = false;
                this.cbAntennaType.Enabled = false;
            }
        }
        /// <summary>
        /// Refresh the data from the base reflection.
        /// </summary>
        /// <param name="p_isAntennaSupported"></param>
        public void RefreshData(bool p_isAntennaSupported)
        {
            try
            {
                this.m_currentTxPower = this.m_ODUReflectionObjRef.TotalTxPower;

                // For GbE products, INTEGRATED or EXTERNAL counts as external and anything else,
                // such as EMBEDDED, as integrated. Paired with setValuesToTarget, choosing
                // External writes INTEGRATED, which reads back here as external.
                if(this.m_productId.GbeSupported ==true)
                {
                    this.m_externalAntenna = (this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.INTEGRATED || 
                        this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.EXTERNAL);
                }

                // Example: with CentralFrequencySupported the threshold is -30, so a total of -35
                // returns here with nothing refreshed and m_manualChange left as it was. A total
                // equal to the threshold continues.
                if (this.m_currentTxPower < this.TxNoTransmitting)
                {
                    return;
                }

                m_manualChange = false;
                if (this.m_externalAntenna == true)
                {
                    this.rbtnExternal.Checked = true;
                }
                else
                {
                    this.rbtnIntegrated.Checked = true;
                }
                // The list is rebuilt on every refresh. The placeholder text is added and selected
                // only when the reflector's type is UNDEFINED, and setValuesToTarget refuses to
                // send while it is still selected.
                this.cbAntennaType.Items.Clear();
                if (this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.UNDEFINED)
                {
                    this.cbAntennaType.Items.Add(GlobalResource.antennaMsgTypeInit);
                    this.cbAntennaType.Items.Add(GlobalConsts.eAntennaType.STANDARD);
                    this.cbAntennaType.Items.Add(GlobalConsts.eAntennaType.HPAR);
                    this.cbAntennaType.SelectedItem = GlobalResource.antennaMsgTypeInit;
                }
                else
                {
                    this.cbAntennaType.Items.Add(GlobalConsts.eAntennaType.STANDARD);
                    this.cbAntennaType.Items.Add(GlobalConsts.eAntennaType.HPAR);
                    // The items are enum values, so the reflector's type selects the matching
                    // entry.
                    this.cbAntennaType.SelectedItem = this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaType;
                }

                if (p_isAntennaSupported)
                {
                    // The reflector stores gains and losses in tenths: a MaxAntennaGain of 285
                    // becomes 28.5.
                    this.m_maxAntennaGain = (this.m_ODUReflectionObjRef.AntennaParamsObj.MaxAntennaGain / 10.0);
                    // A MaxEIRP of 0 is shown as the NA text instead of a number.
                    if(this.m_ODUReflectionObjRef.MaxEIRP==0)
                    {
                        this.nmMaxEIRP.Text = GlobalConsts.LanmeraNA;
                    }
                    else
                    {
                        this.nmMaxEIRP.Text = this.m_ODUReflectionObjRef.MaxEIRP.ToString();
                    }
                    this.m_calcMaxAntennaGain = this.m_maxAntennaGain;
                    this.nmFeederLoss.Value = Convert.ToDecimal(this.m_ODUReflectionObjRef.AntennaParamsObj.FeederLoss / 10.0);
                    this.nmFeederLoss.Maximum = Convert.ToDecimal(this.m_ODUReflectionObjRef.AntennaParamsObj.MaxFeederLoss / 10.0);
                    this.nmFeederLoss.Minimum = Convert.ToDecimal(this.m_ODUReflectionObjRef.AntennaParamsObj.MinFeederLoss / 10.0);
                    // For antenna gain, the range is set before Value, so the loaded gain is
                    // placed within the new bounds.
                    this.nmAntennaGain.Maximum = Convert.ToDecimal(this.m_maxAntennaGain);
                    this.nmAntennaGain.Minimum = Convert.ToDecimal(this.m_ODUReflectionObjRef.AntennaParamsObj.MinAntennaGain / 10.0);
                    this.nmAntennaGain.Value = Convert.ToDecimal(this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaGain / 10.0);
                    // Recomputed after gain and loss are loaded so the EIRP display matches them.
                    this.updateEIRPValue();
                }

                this.m_manualChange = true;
                // Records the loaded values as the clean baseline for IsDirty.
                this.updateInitial();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// RSS Balancd note update.
        /// </summary>
        public void UpdateRSSBalance(GlobalConsts.eCommunityType p_community, bool p_RSSBalanceVisible)
        {
            try
            {
                int RSSBalance = -3;
                GlobalConsts.eAntennaType LocalAntennaType = GlobalConsts.eAntennaType.NONE;
                GlobalConsts.eAntennaType RemoteAntennaType = GlobalConsts.eAntennaType.NONE;
                Boolean LocalAntennaExternal = false;
                Boolean RemoteAntennaExternal = false;           

                // With no link available the note text is left unchanged, but the layout is still
                // adjusted from the current text.
                if (Link.LinkManager.LinkAvailable)
                {
                    // For the remote community the roles swap: the remote site's monitor and
                    // antenna supply the "local" side of the note, and the local site supplies the
                    // "remote" side.
                    if (p_community == GlobalConsts.eCommunityType.LOCAL_COMM)
                    {
                        RSSBalance = Link.LocalMonitor.MonitorDataObj.RSSBalance;
                        LocalAntennaType = Link.LocalSiteReflector.AntennaParamsObj.AntennaType;
                        RemoteAntennaType = Link.RemoteSiteReflector.AntennaParamsObj.AntennaType;
                        // The flags passed to GetRSSNote are the negation of each site's
                        // AntennaExternal property.
                        LocalAntennaExternal = !Link.LocalSiteReflector.AntennaParamsObj.AntennaExternal;
                        RemoteAntennaExternal = !Link.RemoteSiteReflector.AntennaParamsObj.AntennaExternal;
                    }
                    else
                    {
                        RSSBalance = Link.RemoteMonitor.MonitorDataObj.RSSBalance;
                        LocalAntennaType = Link.RemoteSiteReflector.AntennaParamsObj.AntennaType;
                        RemoteAntennaType = Link.LocalSiteReflector.AntennaParamsObj.AntennaType;
                        LocalAntennaExternal = !Link.RemoteSiteReflector.AntennaParamsObj.AntennaExternal;
                        RemoteAntennaExternal = !Link.LocalSiteReflector.AntennaParamsObj.AntennaExternal;
                    }

                    // The note is replaced only when the caller asks for it to be visible.
                    // Otherwise the old text stays, and an empty label still collapses the layout.
                    if (p_RSSBalanceVisible == true)
                        this.lblRSSBalance.Text = CRSSNotifier.GetRSSNote(LocalAntennaType, RemoteAntennaType, LocalAntennaExternal,
                                RemoteAntennaExternal, RSSBalance);
                }
                this.ajustRSSBalanceView();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                // Adjusts the layout even after a failure, using whatever text the label holds.
                this.ajustRSSBalanceView();
            }
        }

        /// <summary>
        /// Shows the Tx power status per rate form, so the user could view the observed
        /// Tx power status per all expected ir rates. 
        /// Shown only when the desired Tx power was changed.
        /// </summary>
        /// <param name="p_community">The site community</param>
        public void ShowTxPowerStatusPerRateForm(GlobalConsts.eCommunityType p_community)
        {
            try
            {
                // Shows the form only when the required Tx power has changed since the last
                // baseline. setValuesToTarget does not reset that baseline, so this can still run
                // after a successful write.
                if(this.udTxPower.IsDirty ==true)
                {
                    frmTxPowerStatus2000 frm = new frmTxPowerStatus2000((Convert.ToInt32(this.udTxPower.Value)), p_community);
                    // The dialog is shown only if the status form has entries. The form is
                    // disposed in both cases.
                    if (frm.StatusIsEmpty == false)
                    {
                        frm.ShowDialog();
                    }
                    frm.Dispose();
                    frm = null;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Writes the changed values into the reflection object and sends them.
        /// </summary>
        public bool setValuesToTarget()
        {
            try
            {
                bool retValue;
                bool targetUpdate = false;
                // Cleared when the connection is switched to the non-external choice. A dirty
                // antenna type is then neither validated nor written.
                bool requiredChangeAntenna = true;
                

                if (this.m_ODUReflectionObjRef == null)
                {
                    return false;
                }
                if (this.rbtnExternal.IsDirty || this.rbtnIntegrated.IsDirty)
                {
                    // External checked writes INTEGRATED; Integrated checked writes EMBEDDED.
                    if (this.m_externalAntenna == true)
                    {
                        this.m_ODUReflectionObjRef.AntennaConnectionType = GlobalConsts.eAntennaConnectionType.INTEGRATED;
                    }
                    else
                    {
                        this.m_ODUReflectionObjRef.AntennaConnectionType = GlobalConsts.eAntennaConnectionType.EMBEDDED;
                        requiredChangeAntenna = false;

                    }
                    targetUpdate = true;
                }

                if (this.nmAntennaGain.IsDirty)
                {
                    // Converts back to tenths: 28.5 becomes 285. Convert.ToInt32 rounds any
                    // leftover fraction to the nearest integer.
                    this.m_ODUReflectionObjRef.AntennaGain = Convert.ToInt32(
                        Convert.ToDouble(this.nmAntennaGain.Value) * 10);
                    targetUpdate = true;
                }
                if (this.nmFeederLoss.IsDirty)
                {
                    this.m_ODUReflectionObjRef.FeederLoss = Convert.ToInt32(
                        Convert.ToDouble(this.nmFeederLoss.Value) * 10);
                    targetUpdate = true;
                }
                if (this.cbAntennaType.IsDirty)
                {
                    if (requiredChangeAntenna == true)
                    {
                        // While the placeholder is selected, an error icon is set on the combo and
                        // the method returns false before setObjData. Connection type, gain and
                        // loss may already be assigned on the reflector object by this point.
                        if (this.cbAntennaType.SelectedItem.ToString() == GlobalResource.antennaMsgTypeInit)
                        {
                            this.errorProvider1.SetError(this.cbAntennaType, GlobalResource.ctlAntennaGain2000Msg_SelectAntennaType);
                            return false;
                        }
                        else if (this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaType == GlobalConsts.eAntennaType.UNDEFINED)
                        {
                            // Once a real type is chosen for a site whose type was UNDEFINED, the
                            // placeholder is dropped from the list.
                            this.cbAntennaType.Items.Remove(GlobalResource.antennaMsgTypeInit);
                        }
                        // The selected item must be an enum value here; the placeholder string
                        // case has already returned.
                        this.m_ODUReflectionObjRef.AntennaType = (GlobalConsts.eAntennaType)this.cbAntennaType.SelectedItem;
                        targetUpdate = true;
                    }
                }
                if (this.udTxPower.IsDirty)
                {
                    // The required Tx power is sent as a whole number of dBm.
                    this.m_ODUReflectionObjRef.TxPowerValue = Convert.ToInt32(this.udTxPower.Value);
                    targetUpdate = true;
                }

                
                // All dirty fields go out in a single setObjData call. With nothing dirty, the
                // method reports success without sending anything.
                if (targetUpdate == true)
                {
                    retValue = this.m_ODUReflectionObjRef.setObjData();

                }
                else
                {
                    retValue = true;
                }
                return retValue;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }


        #region Update Elements on the UI for dynamic periodic updates from the ODU.
        /// <summary>
        /// Updates the tx current values on the control, if recquired - update it.
        /// </summary>
        public bool updateTXCurrentTotalAndPerRadioDisplay()
        {
            
            try
            {


                // Without a bound reflector nothing is updated and the method returns false.
                if (this.m_ODUReflectionObjRef == null)
                {
                    return false;
                }
                // During RECOVERING_CONNECTION, CONNECTING or ACQUIRING, a per-radio value equal
                // to TxNoTransmitting is shown as the NA text. In every other link state the
                // number is shown as is. Example: with a threshold of -10, a value of -10 shows NA
                // while CONNECTING but "-10" once the status changes.
                if ((Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.RECOVERING_CONNECTION) ||
                        (Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.CONNECTING) ||
                        (Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.ACQUIRING) )
                {
                    if (this.m_ODUReflectionObjRef.TxPowerCurrentValue == TxNoTransmitting)
                    {
                        this.lblCurTxPowerPerRadionVal.Text = GlobalConsts.LanmeraNA;
                    }
                    else
                    {
                        // The label is written only when its text differs, which avoids needless
                        // redraws on each periodic update.
                        if (this.lblCurTxPowerPerRadionVal.Text.Equals(m_ODUReflectionObjRef.TxPowerCurrentValue.ToString()) == false)
                        {
                            this.lblCurTxPowerPerRadionVal.Text = this.m_ODUReflectionObjRef.TxPowerCurrentValue.ToString();
                        }
                    }
                }
                else
                {
                    if (this.lblCurTxPowerPerRadionVal.Text.Equals(m_ODUReflectionObjRef.TxPowerCurrentValue.ToString()) == false)
                    {
                        this.lblCurTxPowerPerRadionVal.Text = this.m_ODUReflectionObjRef.TxPowerCurrentValue.ToString();
                    }
                }

                // The NA check for the total readout uses the per-radio TxPowerCurrentValue, while
                // the number displayed is TotalTxPower.
                if ((Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.RECOVERING_CONNECTION) ||
                    (Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.CONNECTING) ||
                    (Link.BasicDataObj.LinkStatus == GlobalConsts.eLinkStatus.ACQUIRING) )
                {
                    if (this.m_ODUReflectionObjRef.TxPowerCurrentValue == TxNoTransmitting)
                    {
                        this.lblCurTxPowerTotalVal.Text = GlobalConsts.LanmeraNA;
                    }
                    else
                    {
                        if (this.lblCurTxPowerTotalVal.Text.Equals(m_ODUReflectionObjRef.TotalTxPower.ToString()) == false)
                        {
                            this.lblCurTxPowerTotalVal.Text = this.m_ODUReflectionObjRef.TotalTxPower.ToString();
                        }
                    }
                }
                else
                {
                    if (this.lblCurTxPowerTotalVal.Text.Equals(m_ODUReflectionObjRef.TotalTxPower.ToString()) == false)
                    {
                        this.lblCurTxPowerTotalVal.Text = this.m_ODUReflectionObjRef.TotalTxPower.ToString();
                    }
                }
                
                // Here a MaxEIRP of 0 is written as its number; the NA text for zero is applied
                // only by RefreshData.
                if (this.nmMaxEIRP.Text.Equals(m_ODUReflectionObjRef.MaxEIRP.ToString()) == false)
                {
                    this.nmMaxEIRP.Text = this.m_ODUReflectionObjRef.MaxEIRP.ToString();
                }
                // EIRP is recomputed on every periodic update.
                this.updateEIRPValue();
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Set the TxDesired and related elements, look into the reflection, and use it to init gui.
        /// </summary>
        public void RefreshDesiredTxPower()
        {
            
            try
            {
                // When Tx power is not enabled, the whole Tx power section is hidden instead of
                // loaded.
                if (this.m_ODUReflectionObjRef.TxPowerEnabled == true)
                {
                    int minTxPowerValue = this.m_ODUReflectionObjRef.MinTxPowerValue;
                    // The upper limit is the maximum Tx power at the link's MinRateIndex entry.
                    int maxTxPowerValue = this.m_ODUReflectionObjRef.MaxTxPowerValues[Link.LinkManager.MinRateIndex];

                    int desiredTxPowerVal = this.m_ODUReflectionObjRef.TxPowerValue;

                    //Set Dynamic Range
                    this.udTxPower.Increment = new decimal(1);
                    // The range is replaced before the value is set, and Increment 1 makes each
                    // step one dBm.
                    this.udTxPower.Minimum = (decimal)minTxPowerValue;
                    this.udTxPower.Maximum = (decimal)maxTxPowerValue;
                    //Set Desired Value
                    if (desiredTxPowerVal > maxTxPowerValue)
                        this.udTxPower.Value = this.udTxPower.Maximum;
                    else if (desiredTxPowerVal < minTxPowerValue)
                        this.udTxPower.Value = this.udTxPower.Minimum;
                    else
                        this.udTxPower.Value = (decimal)desiredTxPowerVal;
                    // The clamped value becomes the clean baseline, so it only counts as a change
                    // if the user edits it afterwards.
                    this.udTxPower.UpdateInitialValue(this.udTxPower.Value);
                }
                else
                {
                    this.disableTxPowerSection();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion Update Elements on the UI for dynamic periodic updates from the ODU.
        #endregion Public Methods

        #region Properties
        /// <summary>
        /// Return if antenna gain control is dirt.
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                // True if any of the six editable inputs differs from its baseline.
                return (this.nmFeederLoss.IsDirty || this.nmAntennaGain.IsDirty ||
                    this.cbAntennaType.IsDirty || this.udTxPower.IsDirty || this.rbtnExternal.IsDirty ||
                    this.rbtnIntegrated.IsDirty);
            }
        }
        /// <summary>
        /// Return if antenna type control is dirt.
        /// </summary>
        public bool IsDirtyAntennaType
        {
            get 
            { 
                return this.cbAntennaType.IsDirty; 
            }
        }

        public bool IsDirtyAntennaConnectionType
        {
            get
            {
                // A change of connection type can show on either button, so both are checked.
                return this.rbtnExternal.IsDirty || this.rbtnIntegrated.IsDirty;
            }
        }

        public bool EnableAntennaType
        {
            set
            {
                // Enables only the combo, independent of ReadOnlyMode and
                // EnableConfigurationOnExternal.
                this.cbAntennaType.Enabled = value;
                // Non-GbE products leave pnlEmbeddedAntenna untouched. GbE products enable it only
                // when value is true and the connection type is INTEGRATED or EMBEDDED, and
                // disable it otherwise.
                if (this.m_productId.GbeSupported)
                {
                    if ((this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.INTEGRATED
                        || this.m_ODUReflectionObjRef.AntennaParamsObj.AntennaConnectionType == GlobalConsts.eAntennaConnectionType.EMBEDDED)
                        && value == true)
                    {
                        this.pnlEmbeddedAntenna.Enabled = true;
                    }
                    else
                    {
                        this.pnlEmbeddedAntenna.Enabled = false;
                    }
                }



            }
        }

        /// <summary>
        /// Return if tx power control is dirt.
        /// </summary>
        public bool IsDirtyTxPower
        {
            get 
            { 
                return this.udTxPower.IsDirty; 
            }
        }

        

        /// <summary>
        /// Return the Tx power value that will mark no transmitting
        /// </summary>
        private int TxNoTransmitting
        {
            get
            {
                // The no-transmit threshold is -30 when CentralFrequencySupported and -10
                // otherwise. RefreshData skips refreshing when the current power is strictly below
                // it, and the periodic display compares against it for equality.
                if (this.m_productId.CentralFrequencySupported )
                {
                    return -30;
                }
                else
                {
                    return -10;
                }
            }
        }

        /// <summary>
        /// Return DesiredAntennaType.
        /// </summary>
        public GlobalConsts.eAntennaType DesiredAntennaType 
        { 
            get
            {
                // Unboxes the combo selection. It throws if the placeholder string is selected or
                // nothing is selected, so callers should check for a real type first.
                return (GlobalConsts.eAntennaType)cbAntennaType.SelectedItem;
            }
        }
    #endregion Properties

    #region Events

        /// <summary>
        /// Event handler, capture mouse event when user clicks and set focus on it.
        /// </summary>
        /// <param name="sender">sender ctlAntennaGain2000 control.</param>
        /// <param name="e">MouseEventArgs.</param>
        private void Control_MouseClick(object sender, MouseEventArgs e)
        {
            (sender as Control).Focus();
        }
    #endregion Events

    #region Dispose

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            // Handlers are detached before the child components are disposed, while the children
            // still exist.
            RemoveEvents();
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

    #endregion Dispose

    #region Windows Form Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ctlAntennaGain2000));
            this.cbAntennaType = new CComboBox(this.components);
            this.lblCurTxPowerPerRadionVal = new System.Windows.Forms.Label();
            this.lblCurTxPower = new System.Windows.Forms.Label();
            this.udTxPower = new CNumericUpDown(this.components);
            this.lblTxPower = new System.Windows.Forms.Label();
            this.lblAntennaType = new System.Windows.Forms.Label();
            this.lblTxPowerCurrentUnit = new System.Windows.Forms.Label();
            this.lblTxPowerPerRadionUnit = new System.Windows.Forms.Label();
            this.lblCurTxPowerTotalVal = new System.Windows.Forms.Label();
            this.lblTotalTxPower = new System.Windows.Forms.Label();
            this.lblTxPowerDesiredUnit = new System.Windows.Forms.Label();
            this.errorProvider1 = new System.Windows.Forms.ErrorProvider(this.components);
            this.lblRSSBalanceIcon = new System.Windows.Forms.Label();
            this.grAntennaType = new System.Windows.Forms.GroupBox();
            this.pnlEmbeddedAntenna = new System.Windows.Forms.Panel();
            this.rbtnExternal = new CRadioButton();
            this.rbtnIntegrated = new CRadioButton();
            this.lblConnectionType = new System.Windows.Forms.Label();
            this.lblRSSBalance = new System.Windows.Forms.Label();
            this.grTxPower = new System.Windows.Forms.GroupBox();
            ((System.ComponentModel.ISupportInitialize)(this.nmAntennaGain)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.nmFeederLoss)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.udTxPower)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).BeginInit();
            this.grAntennaType.SuspendLayout();
            this.pnlEmbeddedAntenna.SuspendLayout();
            this.grTxPower.SuspendLayout();
            this.SuspendLayout();
            // 
            // nmEIRP
            // 
            this.nmEIRP.Location = new System.Drawing.Point(214, 337);
            this.nmEIRP.Size = new System.Drawing.Size(70, 20);
            // 
            // lblAntennaGain
            // 
            this.lblAntennaGain.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblAntennaGain.Location = new System.Drawing.Point(14, 259);
            // 
            // lblFeederLosses
            // 
            this.lblFeederLosses.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblFeederLosses.Location = new System.Drawing.Point(14, 287);
            // 
            // lblEIRP
            // 
            this.lblEIRP.Location = new System.Drawing.Point(14, 343);
            // 
            // lblMaxEIRP
            // 
            this.lblMaxEIRP.Location = new System.Drawing.Point(14, 315);
            // 
            // nmMaxEIRP
            // 
            this.nmMaxEIRP.Location = new System.Drawing.Point(214, 310);
            this.nmMaxEIRP.Size = new System.Drawing.Size(70, 20);
            // 
            // nmAntennaGain
            // 
            this.nmAntennaGain.Location = new System.Drawing.Point(214, 256);
            // 
            // nmFeederLoss
            // 
            this.nmFeederLoss.Location = new System.Drawing.Point(214, 283);
            // 
            // lblAntennaUnit
            // 
            this.lblAntennaUnit.Location = new System.Drawing.Point(306, 259);
            // 
            // lblFeederUnit
            // 
            this.lblFeederUnit.Location = new System.Drawing.Point(306, 287);
            // 
            // lblMaxEIRPUnit
            // 
            this.lblMaxEIRPUnit.Location = new System.Drawing.Point(306, 315);
            // 
            // EIRP
            // 
            this.EIRP.Location = new System.Drawing.Point(306, 343);
            // 
            // grAntennaParams
            // 
            this.grAntennaParams.Dock = System.Windows.Forms.DockStyle.None;
            this.grAntennaParams.Location = new System.Drawing.Point(3, 240);
            this.grAntennaParams.Size = new System.Drawing.Size(343, 123);
            // 
            // cbAntennaType
            // 
            this.cbAntennaType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cbAntennaType.FormattingEnabled = true;
            this.cbAntennaType.IsReadOnly = false;
            this.cbAntennaType.Location = new System.Drawing.Point(211, 33);
            this.cbAntennaType.Name = "cbAntennaType";
            this.cbAntennaType.Size = new System.Drawing.Size(99, 21);
            this.cbAntennaType.TabIndex = 14;
            this.cbAntennaType.Text = null;
            // 
            // lblCurTxPowerPerRadionVal
            // 
            this.lblCurTxPowerPerRadionVal.BackColor = System.Drawing.SystemColors.Control;
            this.lblCurTxPowerPerRadionVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblCurTxPowerPerRadionVal.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.lblCurTxPowerPerRadionVal.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lblCurTxPowerPerRadionVal.Location = new System.Drawing.Point(211, 43);
            this.lblCurTxPowerPerRadionVal.Name = "lblCurTxPowerPerRadionVal";
            this.lblCurTxPowerPerRadionVal.Size = new System.Drawing.Size(68, 21);
            this.lblCurTxPowerPerRadionVal.TabIndex = 18;
            this.lblCurTxPowerPerRadionVal.Tag = "1";
            this.lblCurTxPowerPerRadionVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblCurTxPower
            // 
            this.lblCurTxPower.AutoSize = true;
            this.lblCurTxPower.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblCurTxPower.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblCurTxPower.Location = new System.Drawing.Point(6, 47);
            this.lblCurTxPower.Name = "lblCurTxPower";
            this.lblCurTxPower.Size = new System.Drawing.Size(106, 13);
            this.lblCurTxPower.TabIndex = 17;
            this.lblCurTxPower.Tag = "ctlAntennaGain2000Txt_lblCurTxPower";
            this.lblCurTxPower.Text = "Tx Power (per radio)";
            this.lblCurTxPower.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // udTxPower
            // 
            this.udTxPower.BackColor = System.Drawing.SystemColors.Window;
            this.udTxPower.IsReadOnly = false;
            this.udTxPower.Location = new System.Drawing.Point(211, 19);
            this.udTxPower.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.udTxPower.Name = "udTxPower";
            this.udTxPower.ReadOnly = true;
            this.udTxPower.Size = new System.Drawing.Size(83, 20);
            this.udTxPower.TabIndex = 15;
            this.udTxPower.TextAlign = System.Windows.Forms.HorizontalAlignment.Center;
            // 
            // lblTxPower
            // 
            this.lblTxPower.AutoSize = true;
            this.lblTxPower.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblTxPower.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblTxPower.Location = new System.Drawing.Point(6, 22);
            this.lblTxPower.Name = "lblTxPower";
            this.lblTxPower.Size = new System.Drawing.Size(152, 13);
            this.lblTxPower.TabIndex = 16;
            this.lblTxPower.Tag = "ctlAntennaGain2000Txt_lblTxPower";
            this.lblTxPower.Text = "Required Tx Power (per radio)";
            this.lblTxPower.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // lblAntennaType
            // 
            this.lblAntennaType.AutoSize = true;
            this.lblAntennaType.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblAntennaType.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblAntennaType.Location = new System.Drawing.Point(6, 36);
            this.lblAntennaType.Name = "lblAntennaType";
            this.lblAntennaType.Size = new System.Drawing.Size(75, 13);
            this.lblAntennaType.TabIndex = 19;
            this.lblAntennaType.Tag = "genTxtAntennaType";
            this.lblAntennaType.Text = "Antenna Type";
            this.lblAntennaType.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // lblTxPowerCurrentUnit
            // 
            this.lblTxPowerCurrentUnit.AutoSize = true;
            this.lblTxPowerCurrentUnit.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblTxPowerCurrentUnit.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblTxPowerCurrentUnit.Location = new System.Drawing.Point(303, 46);
            this.lblTxPowerCurrentUnit.Name = "lblTxPowerCurrentUnit";
            this.lblTxPowerCurrentUnit.Size = new System.Drawing.Size(35, 13);
            this.lblTxPowerCurrentUnit.TabIndex = 20;
            this.lblTxPowerCurrentUnit.Tag = "genTxt_dBmUnits";
            this.lblTxPowerCurrentUnit.Text = "[dBm]";
            // 
            // lblTxPowerPerRadionUnit
            // 
            this.lblTxPowerPerRadionUnit.AutoSize = true;
            this.lblTxPowerPerRadionUnit.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblTxPowerPerRadionUnit.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblTxPowerPerRadionUnit.Location = new System.Drawing.Point(303, 72);
            this.lblTxPowerPerRadionUnit.Name = "lblTxPowerPerRadionUnit";
            this.lblTxPowerPerRadionUnit.Size = new System.Drawing.Size(35, 13);
            this.lblTxPowerPerRadionUnit.TabIndex = 23;
            this.lblTxPowerPerRadionUnit.Tag = "genTxt_dBmUnits";
            this.lblTxPowerPerRadionUnit.Text = "[dBm]";
            // 
            // lblCurTxPowerTotalVal
            // 
            this.lblCurTxPowerTotalVal.BackColor = System.Drawing.SystemColors.Control;
            this.lblCurTxPowerTotalVal.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblCurTxPowerTotalVal.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.lblCurTxPowerTotalVal.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lblCurTxPowerTotalVal.Location = new System.Drawing.Point(211, 69);
            this.lblCurTxPowerTotalVal.Name = "lblCurTxPowerTotalVal";
            this.lblCurTxPowerTotalVal.Size = new System.Drawing.Size(68, 21);
            this.lblCurTxPowerTotalVal.TabIndex = 22;
            this.lblCurTxPowerTotalVal.Tag = "1";
            this.lblCurTxPowerTotalVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblTotalTxPower
            // 
            this.lblTotalTxPower.AutoSize = true;
            this.lblTotalTxPower.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblTotalTxPower.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblTotalTxPower.Location = new System.Drawing.Point(6, 70);
            this.lblTotalTxPower.Name = "lblTotalTxPower";
            this.lblTotalTxPower.Size = new System.Drawing.Size(97, 13);
            this.lblTotalTxPower.TabIndex = 21;
            this.lblTotalTxPower.Tag = "ctlAntennaGain2000Txt_lblTotalTxPower";
            this.lblTotalTxPower.Text = "Tx Power (system)";
            this.lblTotalTxPower.MouseClick += new System.Windows.Forms.MouseEventHandler(this.Control_MouseClick);
            // 
            // lblTxPowerDesiredUnit
            // 
            this.lblTxPowerDesiredUnit.AutoSize = true;
            this.lblTxPowerDesiredUnit.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblTxPowerDesiredUnit.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblTxPowerDesiredUnit.Location = new System.Drawing.Point(303, 21);
            this.lblTxPowerDesiredUnit.Name = "lblTxPowerDesiredUnit";
            this.lblTxPowerDesiredUnit.Size = new System.Drawing.Size(35, 13);
            this.lblTxPowerDesiredUnit.TabIndex = 24;
            this.lblTxPowerDesiredUnit.Tag = "genTxt_dBmUnits";
            this.lblTxPowerDesiredUnit.Text = "[dBm]";
            // 
            // errorProvider1
            // 
            this.errorProvider1.BlinkStyle = System.Windows.Forms.ErrorBlinkStyle.NeverBlink;
            this.errorProvider1.ContainerControl = this;
            // 
            // lblRSSBalanceIcon
            // 
            this.lblRSSBalanceIcon.Image = ((System.Drawing.Image)(resources.GetObject("lblRSSBalanceIcon.Image")));
            this.lblRSSBalanceIcon.Location = new System.Drawing.Point(12, 52);
            this.lblRSSBalanceIcon.Name = "lblRSSBalanceIcon";
            this.lblRSSBalanceIcon.Size = new System.Drawing.Size(27, 30);
            this.lblRSSBalanceIcon.TabIndex = 25;
            this.lblRSSBalanceIcon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.lblRSSBalanceIcon.Visible = false;
            // 
            // grAntennaType
            // 
            this.grAntennaType.Controls.Add(this.pnlEmbeddedAntenna);
            this.grAntennaType.Controls.Add(this.lblConnectionType);
            this.grAntennaType.Controls.Add(this.lblRSSBalance);
            this.grAntennaType.Controls.Add(this.lblAntennaType);
            this.grAntennaType.Controls.Add(this.lblRSSBalanceIcon);
            this.grAntennaType.Controls.Add(this.cbAntennaType);
            this.grAntennaType.Location = new System.Drawing.Point(3, 3);
            this.grAntennaType.Name = "grAntennaType";
            this.grAntennaType.Size = new System.Drawing.Size(343, 140);
            this.grAntennaType.TabIndex = 26;
            this.grAntennaType.TabStop = false;
            // 
            // pnlEmbeddedAntenna
            // 
            this.pnlEmbeddedAntenna.Controls.Add(this.rbtnExternal);
            this.pnlEmbeddedAntenna.Controls.Add(this.rbtnIntegrated);
            this.pnlEmbeddedAntenna.Enabled = false;
            this.pnlEmbeddedAntenna.Location = new System.Drawing.Point(147, 7);
            this.pnlEmbeddedAntenna.Name = "pnlEmbeddedAntenna";
            this.pnlEmbeddedAntenna.Size = new System.Drawing.Size(183, 22);
            this.pnlEmbeddedAntenna.TabIndex = 30;
            // 
            // rbtnExternal
            // 
            this.rbtnExternal.AutoSize = true;
            this.rbtnExternal.Location = new System.Drawing.Point(19, 6);
            this.rbtnExternal.Name = "rbtnExternal";
            this.rbtnExternal.Size = new System.Drawing.Size(63, 17);
            this.rbtnExternal.TabIndex = 28;
            this.rbtnExternal.TabStop = true;
            this.rbtnExternal.Tag = "ExternalAntenna";
            this.rbtnExternal.Text = "External";
            this.rbtnExternal.UseVisualStyleBackColor = true;
            // 
            // rbtnIntegrated
            // 
            this.rbtnIntegrated.AutoSize = true;
            this.rbtnIntegrated.Location = new System.Drawing.Point(91, 6);
            this.rbtnIntegrated.Name = "rbtnIntegrated";
            this.rbtnIntegrated.Size = new System.Drawing.Size(73, 17);
            this.rbtnIntegrated.TabIndex = 29;
            this.rbtnIntegrated.TabStop = true;
            this.rbtnIntegrated.Tag = "IntegartedAntenna";
            this.rbtnIntegrated.Text = "Integrated";
            this.rbtnIntegrated.UseVisualStyleBackColor = true;
            // 
            // lblConnectionType
            // 
            this.lblConnectionType.AutoSize = true;
            this.lblConnectionType.Font = new System.Drawing.Font("Tahoma", 8.25F);
            this.lblConnectionType.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblConnectionType.Location = new System.Drawing.Point(6, 15);
            this.lblConnectionType.Name = "lblConnectionType";
            this.lblConnectionType.Size = new System.Drawing.Size(132, 13);
            this.lblConnectionType.TabIndex = 27;
            this.lblConnectionType.Tag = "genTxtAntennaConType";
            this.lblConnectionType.Text = "Antenna Connection Type";
            // 
            // lblRSSBalance
            // 
            this.lblRSSBalance.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblRSSBalance.ForeColor = System.Drawing.SystemColors.WindowText;
            this.lblRSSBalance.Location = new System.Drawing.Point(43, 56);
            this.lblRSSBalance.Name = "lblRSSBalance";
            this.lblRSSBalance.Size = new System.Drawing.Size(286, 78);
            this.lblRSSBalance.TabIndex = 26;
            this.lblRSSBalance.Visible = false;
            // 
            // grTxPower
            // 
            this.grTxPower.Controls.Add(this.lblCurTxPowerTotalVal);
            this.grTxPower.Controls.Add(this.lblTxPower);
            this.grTxPower.Controls.Add(this.lblTxPowerPerRadionUnit);
            this.grTxPower.Controls.Add(this.udTxPower);
            this.grTxPower.Controls.Add(this.lblTotalTxPower);
            this.grTxPower.Controls.Add(this.lblCurTxPower);
            this.grTxPower.Controls.Add(this.lblTxPowerDesiredUnit);
            this.grTxPower.Controls.Add(this.lblCurTxPowerPerRadionVal);
            this.grTxPower.Controls.Add(this.lblTxPowerCurrentUnit);
            this.grTxPower.Location = new System.Drawing.Point(3, 140);
            this.grTxPower.Name = "grTxPower";
            this.grTxPower.Size = new System.Drawing.Size(343, 101);
            this.grTxPower.TabIndex = 27;
            this.grTxPower.TabStop = false;
            // 
            // ctlAntennaGain2000
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.Controls.Add(this.grAntennaType);
            this.Controls.Add(this.grTxPower);
            this.Name = "ctlAntennaGain2000";
            this.Size = new System.Drawing.Size(355, 372);
            this.Controls.SetChildIndex(this.grAntennaParams, 0);
            this.Controls.SetChildIndex(this.nmFeederLoss, 0);
            this.Controls.SetChildIndex(this.nmEIRP, 0);
            this.Controls.SetChildIndex(this.nmMaxEIRP, 0);
            this.Controls.SetChildIndex(this.lblFeederLosses, 0);
            this.Controls.SetChildIndex(this.lblEIRP, 0);
            this.Controls.SetChildIndex(this.lblMaxEIRP, 0);
            this.Controls.SetChildIndex(this.lblFeederUnit, 0);
            this.Controls.SetChildIndex(this.lblMaxEIRPUnit, 0);
            this.Controls.SetChildIndex(this.EIRP, 0);
            this.Controls.SetChildIndex(this.grTxPower, 0);
            this.Controls.SetChildIndex(this.lblAntennaGain, 0);
            this.Controls.SetChildIndex(this.lblAntennaUnit, 0);
            this.Controls.SetChildIndex(this.nmAntennaGain, 0);
            this.Controls.SetChildIndex(this.grAntennaType, 0);
            ((System.ComponentModel.ISupportInitialize)(this.nmAntennaGain)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.nmFeederLoss)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.udTxPower)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.errorProvider1)).EndInit();
            this.grAntennaType.ResumeLayout(false);
            this.grAntennaType.PerformLayout();
            this.pnlEmbeddedAntenna.ResumeLayout(false);
            this.pnlEmbeddedAntenna.PerformLayout();
            this.grTxPower.ResumeLayout(false);
            this.grTxPower.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion Windows Form Designer generated code
    }
}
