/*
 * Shows the hot standby mode as three radio buttons (primary, secondary, disabled) and reports
 * user edits through the Changed event. InitData reads the mode from the local site, the remote
 * site or both, and checks the matching button. It clears m_isLoaded while doing so, so the
 * CheckedChanged handler stays silent during loading. It then passes each button's loaded state to
 * UpdateInitialValue, and IsDirty is later taken from the buttons' own IsDirty. Later clicks
 * update a hint about the second link, and the Changed event is raised only when IsDirty holds.
 * HotStanbyMode reads the current choice back.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxBusinessLogic;
using System.Threading;
using System.Collections.Generic;

namespace BraveRo
{
    public class ctlHotStanbyConfig : UserControlEx
    {
        /// <summary>
        /// False while InitData sets the buttons and true afterwards. Mode_CheckedChanged does
        /// nothing while it is false, so loading neither shows a hint nor raises Changed.
        /// </summary>
        bool m_isLoaded = false;

        /// <summary>
        /// Set once in the constructor from GlobalResource, after ApplyCultureToForm has run.
        /// </summary>
        readonly string SECOND_LINK_IS_PRIMARY;
        readonly string SECOND_LINK_IS_SECONDARY;
        public delegate void ChangeEventHandler();
        ChangeEventHandler m_evtChanged;
        /// <summary>
        /// Handlers are added and removed without a lock, using a compare-and-swap loop on
        /// m_evtChanged.
        /// </summary>
        public event ChangeEventHandler Changed
        {
            add
            {
                ChangeEventHandler savedHandler;
                ChangeEventHandler currentHandler = m_evtChanged;
                // Combine builds a new delegate from the snapshot, because delegates are
                // immutable. CompareExchange stores it only if the field still equals the
                // snapshot. If another thread changed the field in between, the returned value
                // differs and the loop retries with that value.
                do
                {
                    savedHandler = currentHandler;
                    ChangeEventHandler newHandler = (ChangeEventHandler)System.Delegate.Combine(savedHandler, value);
                    currentHandler = Interlocked.CompareExchange<ChangeEventHandler>(ref m_evtChanged, newHandler, savedHandler);
                } while (savedHandler != currentHandler);
            }
            remove
            {
                ChangeEventHandler savedHandler;
                ChangeEventHandler currentHandler = m_evtChanged;
                // Same loop as add, using Remove. Removing a handler that was never added returns
                // an unchanged delegate, which is then stored back.
                do
                {
                    savedHandler = currentHandler;
                    ChangeEventHandler newHandler = (ChangeEventHandler)System.Delegate.Remove(savedHandler, value);
                    currentHandler = Interlocked.CompareExchange<ChangeEventHandler>(ref m_evtChanged, newHandler, savedHandler);
                } while (savedHandler != currentHandler);
            }
        }

        private IContainer components;
        private CRadioButton rbtnPrimary;
        private CRadioButton rbtnSecondary;
        private CLabelNotify lblNotification;
        private CRadioButton rbtnDisabled;
        private Label lblHotStandbyMode;
        private CLabelNotify lblNotSupported;
        private GroupBox grpHotStanbyMode;
        private Panel pnlHotStanbyMode;

        /// <summary>
        /// InitializeComponent must run first because AddEvents and InitNotificationLabel use the
        /// buttons and labels it creates.
        /// </summary>
        public ctlHotStanbyConfig()
        {
            InitializeComponent();
            UIMethods.ApplyCultureToForm(this);
            SECOND_LINK_IS_PRIMARY = GlobalResource.ctlHotStanbyConfigMsg_SecondPrimary;
            SECOND_LINK_IS_SECONDARY = GlobalResource.ctlHotStanbyConfigMsg_SecondSecondary;
            AddEvents();
            InitNotificationLabel();
        }

        private void AddEvents()
        {
            rbtnPrimary.CheckedChanged += new EventHandler(Mode_CheckedChanged);
            rbtnSecondary.CheckedChanged += new EventHandler(Mode_CheckedChanged);
            rbtnDisabled.CheckedChanged += new EventHandler(Mode_CheckedChanged);
        }

        /// <summary>
        /// Removal works even with freshly built delegates, because delegates for the same method
        /// and target compare equal.
        /// </summary>
        private void RemoveEvents()
        {
            rbtnPrimary.CheckedChanged -= new EventHandler(Mode_CheckedChanged);
            rbtnSecondary.CheckedChanged -= new EventHandler(Mode_CheckedChanged);
            rbtnDisabled.CheckedChanged -= new EventHandler(Mode_CheckedChanged);
        }

        private void InitNotificationLabel()
        {
            lblNotification.NotificatinIcon = GlobalConsts.eNotifyIcon.notify_Arrow_Dwn_Alpha;
            lblNotification.Text = String.Empty;
            lblNotification.Visible = false;
        }

        /// <summary>
        /// Handlers run only when at least one button differs from its recorded initial value.
        /// Exceptions thrown by handlers are logged and not passed to the caller.
        /// </summary>
        private void RaiseChangeEvent()
        {
            try
            {
                if (IsDirty && m_evtChanged != null)
                    m_evtChanged();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Initialize control display
        /// </summary>
        /// <param name="p_localMode">Hot standby mode at local site</param>
        /// <param name="p_remoteMode">Hot standby mode at remote site</param>
        /// <returns>HotStanbyMode if local and remote hot stndby are on same mode (Primary or Secondary or Disabled)
        /// Otherwise Unknown is returned</returns>
        private CHotStandby.eHotStandbyModes AnalyzeMode(CHotStandby.eHotStandbyModes p_localMode, CHotStandby.eHotStandbyModes p_remoteMode)
        {
            // Unknown is the result unless both sites report the same known mode. For example,
            // local Primary with remote Secondary gives Unknown, and Disabled with Disabled gives
            // Disabled.
            CHotStandby.eHotStandbyModes found = CHotStandby.eHotStandbyModes.Unknown;
            try
            {
                if (p_localMode == CHotStandby.eHotStandbyModes.Primary && p_remoteMode == CHotStandby.eHotStandbyModes.Primary)
                {
                    found = CHotStandby.eHotStandbyModes.Primary;
                }
                else if (p_localMode == CHotStandby.eHotStandbyModes.Secondary && p_remoteMode == CHotStandby.eHotStandbyModes.Secondary)
                {
                    found = CHotStandby.eHotStandbyModes.Secondary;
                }
                else if (p_localMode == CHotStandby.eHotStandbyModes.Disabled && p_remoteMode == CHotStandby.eHotStandbyModes.Disabled)
                {
                    found = CHotStandby.eHotStandbyModes.Disabled;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

            return found;
        }

        /// <summary>
        /// Binds GUI components with data source and fills data.
        /// </summary>
        public bool InitData(GlobalConsts.eSites p_site)
        {
            CHotStandby.eHotStandbyModes mode;
            try 
            {
                mode = CHotStandby.eHotStandbyModes.Unknown;
                // Cleared before any Checked change so that Mode_CheckedChanged ignores the
                // programmatic updates below.
                m_isLoaded = false;
                lblNotSupported.Visible = false;

                // Any other p_site value leaves mode at Unknown.
                if (p_site == GlobalConsts.eSites.Both)
                {
                    mode = AnalyzeMode(Link.LocalSiteReflector.HotStandbyObj.Mode, Link.RemoteSiteReflector.HotStandbyObj.Mode);
                }
                else if (p_site == GlobalConsts.eSites.Local)
                    mode = Link.LocalSiteReflector.HotStandbyObj.Mode;
                else if (p_site == GlobalConsts.eSites.Remote)
                    mode = Link.RemoteSiteReflector.HotStandbyObj.Mode;

                switch (mode)
                {
                    case CHotStandby.eHotStandbyModes.Primary:
                        rbtnPrimary.Checked = true;
                        break;
                    case CHotStandby.eHotStandbyModes.Secondary:
                        rbtnSecondary.Checked = true;
                        break;
                    case CHotStandby.eHotStandbyModes.Disabled:
                        rbtnDisabled.Checked = true;
                        break;
                    // Unknown, including a two-site mismatch from AnalyzeMode, leaves no button
                    // checked, so HotStanbyMode also returns Unknown until the user picks one.
                    default: // Unknown
                        rbtnPrimary.Checked = false;
                        rbtnSecondary.Checked = false;
                        rbtnDisabled.Checked = false;
                        break;
                }
                lblNotification.Visible = false;
                // Records the loaded state as each button's initial value, so IsDirty is measured
                // against what was loaded.
                rbtnDisabled.UpdateInitialValue(rbtnDisabled.Checked);
                rbtnPrimary.UpdateInitialValue(rbtnPrimary.Checked);
                rbtnSecondary.UpdateInitialValue(rbtnSecondary.Checked);
                // Set only after the initial values are recorded. If anything above throws, it
                // stays false and the control ignores clicks.
                m_isLoaded = true;

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// lblNotSupported is docked to fill the control. BringToFront raises it above the group
        /// box so it covers the mode controls. Only InitData hides it again.
        /// </summary>
        public void DisplayAsNotSupported()
        {
            lblNotSupported.BringToFront();
            lblNotSupported.Visible = true;
        }

        /// <summary>
        /// Lets a caller make the current selection the new baseline, for example after applying
        /// it, so IsDirty becomes false.
        /// </summary>
        public void UpdateInitialValue()
        {
            rbtnDisabled.UpdateInitialValue(rbtnDisabled.Checked);
            rbtnPrimary.UpdateInitialValue(rbtnPrimary.Checked);
            rbtnSecondary.UpdateInitialValue(rbtnSecondary.Checked);
        }

        public void DisplayMismatchNotification()
        {
            // Shown for a caller's mismatch case, such as after InitData found the two sites
            // disagreeing.
            lblNotification.Text = GlobalResource.ctlHotStanbyConfigMsg_SelectMode;
            lblNotification.Visible = true;
        }

        #region UI Events
        /// <summary>
        /// Every button's CheckedChanged is wired here. A click changes two buttons, so this
        /// handler, and Changed, can run twice per click. The label always reflects the current
        /// checked state, whichever event runs last.
        /// </summary>
        private void Mode_CheckedChanged(object sender, EventArgs e)
        {
            if (m_isLoaded)
            {
                if (rbtnPrimary.Checked)
                {
                    // Choosing Primary for this link shows the message saying the second link
                    // becomes secondary, and Secondary shows the opposite.
                    lblNotification.Text = SECOND_LINK_IS_SECONDARY;
                    lblNotification.Visible = true;
                }
                else if (rbtnSecondary.Checked)
                {
                    lblNotification.Text = SECOND_LINK_IS_PRIMARY;
                    lblNotification.Visible = true;
                }
                else
                {
                    lblNotification.Text = String.Empty;
                    lblNotification.Visible = false;
                }
                RaiseChangeEvent();
            }
        }

        /// <summary>
        /// Moves focus to the clicked label.
        /// </summary>
        private void Control_MouseClick(object sender, MouseEventArgs e)
        {
            (sender as Control).Focus();
        }
        #endregion UI Events

        #region Properties
        public bool IsDirty
        {
            get
            {
                // True if any one of the three buttons reports itself changed.
                if ((rbtnPrimary.IsDirty) || (rbtnSecondary.IsDirty) || (rbtnDisabled.IsDirty))
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Returns the checked button's mode, or Unknown when none is checked.
        /// </summary>
        public CHotStandby.eHotStandbyModes HotStanbyMode
        {
            get
            {
                CHotStandby.eHotStandbyModes mode = CHotStandby.eHotStandbyModes.Unknown;

                if (rbtnPrimary.Checked)
                    mode = CHotStandby.eHotStandbyModes.Primary;
                else if (rbtnSecondary.Checked)
                    mode = CHotStandby.eHotStandbyModes.Secondary;
                else if (rbtnDisabled.Checked)
                    mode = CHotStandby.eHotStandbyModes.Disabled;

                return mode;
            }
        }
        #endregion Properties

        #region Component Designer generated code
        /// <summary>
        /// The CRadioButton and CLabelNotify instances are created with components, so disposing
        /// the container also releases them.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the layout: the three buttons sit in a panel inside the group box,
        /// lblNotification sits below it, and lblNotSupported fills the control but starts hidden.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new Container();
            ComponentResourceManager resources = new ComponentResourceManager(typeof(ctlHotStanbyConfig));
            this.lblHotStandbyMode = new Label();
            this.grpHotStanbyMode = new GroupBox();
            this.pnlHotStanbyMode = new Panel();
            this.rbtnDisabled = new CRadioButton(this.components);
            this.rbtnPrimary = new CRadioButton(this.components);
            this.rbtnSecondary = new CRadioButton(this.components);
            this.lblNotification = new CLabelNotify(this.components);
            this.lblNotSupported = new CLabelNotify(this.components);
            this.grpHotStanbyMode.SuspendLayout();
            this.pnlHotStanbyMode.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblHotStandbyMode
            // 
            this.lblHotStandbyMode.AutoSize = true;
            this.lblHotStandbyMode.Font = new Font("Tahoma", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((byte)(204)));
            this.lblHotStandbyMode.Location = new Point(8, 20);
            this.lblHotStandbyMode.Name = "lblHotStandbyMode";
            this.lblHotStandbyMode.Size = new Size(37, 13);
            this.lblHotStandbyMode.TabIndex = 4;
            this.lblHotStandbyMode.Tag = "ctlHotStanbyConfigTxt_lblHotStandbyMode";
            this.lblHotStandbyMode.Text = "Mode:";
            this.lblHotStandbyMode.MouseClick += new MouseEventHandler(this.Control_MouseClick);
            // 
            // grpHotStanbyMode
            // 
            this.grpHotStanbyMode.Anchor = AnchorStyles.Top;
            this.grpHotStanbyMode.Controls.Add(this.lblHotStandbyMode);
            this.grpHotStanbyMode.Controls.Add(this.pnlHotStanbyMode);
            this.grpHotStanbyMode.Location = new Point(19, 5);
            this.grpHotStanbyMode.Name = "grpHotStanbyMode";
            this.grpHotStanbyMode.Size = new Size(330, 47);
            this.grpHotStanbyMode.TabIndex = 6;
            this.grpHotStanbyMode.TabStop = false;
            // 
            // pnlHotStanbyMode
            // 
            this.pnlHotStanbyMode.Controls.Add(this.rbtnDisabled);
            this.pnlHotStanbyMode.Controls.Add(this.rbtnPrimary);
            this.pnlHotStanbyMode.Controls.Add(this.rbtnSecondary);
            this.pnlHotStanbyMode.Location = new Point(49, 14);
            this.pnlHotStanbyMode.Name = "pnlHotStanbyMode";
            this.pnlHotStanbyMode.Size = new Size(257, 27);
            this.pnlHotStanbyMode.TabIndex = 3;
            // 
            // rbtnDisabled
            // 
            this.rbtnDisabled.AutoSize = true;
            this.rbtnDisabled.IsReadOnly = false;
            this.rbtnDisabled.Location = new Point(181, 4);
            this.rbtnDisabled.Name = "rbtnDisabled";
            this.rbtnDisabled.Size = new Size(66, 17);
            this.rbtnDisabled.TabIndex = 3;
            this.rbtnDisabled.TabStop = true;
            this.rbtnDisabled.Tag = "genTxtDisabled";
            this.rbtnDisabled.Text = "Disabled";
            this.rbtnDisabled.UseVisualStyleBackColor = true;
            // 
            // rbtnPrimary
            // 
            this.rbtnPrimary.AutoSize = true;
            this.rbtnPrimary.IsReadOnly = false;
            this.rbtnPrimary.Location = new Point(8, 4);
            this.rbtnPrimary.Name = "rbtnPrimary";
            this.rbtnPrimary.Size = new Size(59, 17);
            this.rbtnPrimary.TabIndex = 1;
            this.rbtnPrimary.TabStop = true;
            this.rbtnPrimary.Tag = "ctlHotStanbyConfigTxt_rbtnPrimary";
            this.rbtnPrimary.Text = "Primary";
            this.rbtnPrimary.UseVisualStyleBackColor = true;
            // 
            // rbtnSecondary
            // 
            this.rbtnSecondary.AutoSize = true;
            this.rbtnSecondary.IsReadOnly = false;
            this.rbtnSecondary.Location = new Point(86, 4);
            this.rbtnSecondary.Name = "rbtnSecondary";
            this.rbtnSecondary.Size = new Size(76, 17);
            this.rbtnSecondary.TabIndex = 2;
            this.rbtnSecondary.TabStop = true;
            this.rbtnSecondary.Tag = "ctlHotStanbyConfigTxt_rbtnSecondary";
            this.rbtnSecondary.Text = "Secondary";
            this.rbtnSecondary.UseVisualStyleBackColor = true;
            // 
            // lblNotification
            // 
            this.lblNotification.Anchor = AnchorStyles.Top;
            this.lblNotification.AutoSize = true;
            this.lblNotification.Font = new Font("Tahoma", 8.25F, FontStyle.Italic, GraphicsUnit.Point, ((byte)(204)));
            this.lblNotification.Image = ((Image)(resources.GetObject("lblNotification.Image")));
            this.lblNotification.ImageAlign = ContentAlignment.MiddleLeft;
            this.lblNotification.Location = new Point(16, 58);
            this.lblNotification.Name = "lblNotification";
            this.lblNotification.Size = new Size(91, 13);
            this.lblNotification.TabIndex = 7;
            this.lblNotification.Text = "                            ";
            this.lblNotification.TextAlign = ContentAlignment.BottomLeft;
            this.lblNotification.TooltipText = "";
            this.lblNotification.MouseClick += new MouseEventHandler(this.Control_MouseClick);
            // 
            // lblNotSupported
            // 
            this.lblNotSupported.Dock = DockStyle.Fill;
            this.lblNotSupported.Font = new Font("Tahoma", 9F, FontStyle.Italic, GraphicsUnit.Point, ((byte)(204)));
            this.lblNotSupported.Image = ((Image)(resources.GetObject("lblNotSupported.Image")));
            this.lblNotSupported.ImageAlign = ContentAlignment.MiddleLeft;
            this.lblNotSupported.Location = new Point(8, 8);
            this.lblNotSupported.Name = "lblNotSupported";
            this.lblNotSupported.Size = new Size(356, 74);
            this.lblNotSupported.TabIndex = 8;
            this.lblNotSupported.Tag = "genTxt_FeatureNotSupported";
            this.lblNotSupported.Text = "                            Feature Not Supported";
            this.lblNotSupported.TextAlign = ContentAlignment.MiddleLeft;
            this.lblNotSupported.TooltipText = "";
            this.lblNotSupported.Visible = false;
            // 
            // ctlHotStanbyConfig
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.grpHotStanbyMode);
            this.Controls.Add(this.lblNotification);
            this.Controls.Add(this.lblNotSupported);
            this.Name = "ctlHotStanbyConfig";
            this.Padding = new Padding(8);
            this.Size = new Size(372, 90);
            this.grpHotStanbyMode.ResumeLayout(false);
            this.grpHotStanbyMode.PerformLayout();
            this.pnlHotStanbyMode.ResumeLayout(false);
            this.pnlHotStanbyMode.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
