using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

namespace WmuxCommonCS
{
    /// <summary>
    /// Port showing the transmit clock state. The user picks it from the context menu, and it is
    /// compared against the value read from the module.
    /// </summary>
    public class cmpTDMPortTxClock : cmpTDMPort
    {
        //---------------------------------------------------------------------
        //  Atributes
        //---------------------------------------------------------------------
        /// <summary>
        /// ref the state of the module at first run
        /// </summary>
        private GlobalConsts.eTXClockStates m_initialTxClockState;
        /// <summary>
        /// ref the current state of the module
        /// </summary>
        private GlobalConsts.eTXClockStates m_currentTxClockState;

        private string m_tooltipMessage = string.Empty;


        public cmpTDMPortTxClock(System.ComponentModel.IContainer container)
            : base(container)
        {
            // Both states start as NotAvailable, so a new port is clean until both are set.
            this.m_initialTxClockState = GlobalConsts.eTXClockStates.eTXClockStateNotAvailable;
            this.m_currentTxClockState = GlobalConsts.eTXClockStates.eTXClockStateNotAvailable;
            this.InitTooltip();
            // Hover shows the tooltip and leave deactivates it, so the tip is active only while
            // the pointer is over the port.
            this.MouseHover += new EventHandler(cmpTDMPortTxClock_MouseHover);
            this.MouseLeave += new EventHandler(cmpTDMPortTxClock_MouseLeave);

        }
        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            // Unhooked before base.Dispose, which releases m_tooltip.
            this.MouseHover -= new EventHandler(cmpTDMPortTxClock_MouseHover);
            this.MouseLeave -= new EventHandler(cmpTDMPortTxClock_MouseLeave);
            base.Dispose(disposing);
        }

        #region methods
        //---------------------------------------------------------------------
        //  Properties
        //---------------------------------------------------------------------
        /// <summary>
        /// indicates wether the control has changed or not
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                try
                {
                    bool l_valueChanged = false;
                    // While either state is still NotAvailable the port never reports a change,
                    // even if the other one has been set.
                    if ((this.m_initialTxClockState != GlobalConsts.eTXClockStates.eTXClockStateNotAvailable) && (this.m_currentTxClockState != GlobalConsts.eTXClockStates.eTXClockStateNotAvailable))
                    {
                        l_valueChanged = !(this.m_initialTxClockState == this.m_currentTxClockState);
                    }

                    return l_valueChanged;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }
        /// <summary>
        /// return the current state of the Txclock
        /// this method must be used to get the proper state
        /// in the dlg the currentstate is used to determine state
        /// </summary>
        public GlobalConsts.eTXClockStates CurrentTxClockState
        {
            get
            {
                return m_currentTxClockState;
            }
        }

        internal string TooltipMessage
        {
            set
            {
                m_tooltipMessage = value;
            }
        }

        private void SetTooltip()
        {
            try
            {
                // An empty message leaves the tooltip inactive; a null one throws here and is
                // logged.
                if (!m_tooltipMessage.Equals(string.Empty))
                {
                    this.m_tooltip.Active = true;
                    this.m_tooltip.SetToolTip(this, this.m_tooltipMessage);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// initialize the tooltip and set the parameters
        /// </summary>
        private void InitTooltip()
        {
            this.m_tooltip = new ToolTip();
            // AutomaticDelay must be set first, because assigning it resets the other three
            // delays, which the next lines then override. Delays are in milliseconds: the tip
            // appears after 0.5 s and stays for 30 s.
            this.m_tooltip.AutomaticDelay = 0;
            this.m_tooltip.AutoPopDelay = 30000;
            this.m_tooltip.InitialDelay = 500;
            this.m_tooltip.ReshowDelay = 100;
            // ShowAlways shows the tip even when the form is not active.
            this.m_tooltip.ShowAlways = true;
        }

        /// <summary>
        /// Eventhandler which allows right klick on control 
        /// </summary>
        /// <param name="mevent"></param>
        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            if (mevent.Button == MouseButtons.Right)
            {
                // Right-click gives the port focus. The ItemClicked handler acts only on the
                // focused port, so when several ports share a menu strip, this one is picked.
                this.Focus();
            }
            base.OnMouseDown(mevent);
        }
        #endregion

        #region Eventhandlers
        /// <summary>
        /// set the new state of the tx clock port and its image
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void ContextMenuStrip_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            base.ContextMenuStrip_ItemClicked(sender, e);

            try
            {
                // The clicked item's Tag must hold an eTXClockStates value, and items without a
                // Tag are ignored. A non-menu item gives null here, and the resulting exception is
                // logged.
                ToolStripMenuItem l_sender = e.ClickedItem as ToolStripMenuItem;
                if ((l_sender.Tag != null) && (this.Focused == true))
                {
                    // The image is set first, then the state. Both use this port's Tag as the port
                    // number.
                    this.Image = ctlTDMPortsTxClock.GetTxClockImage((GlobalConsts.eTXClockStates)l_sender.Tag, (int)this.Tag);
                    this.StateChanged((GlobalConsts.eTXClockStates)l_sender.Tag);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        #region setter
        /// <summary>
        /// must be called only after a module query, to update the initial state of the control
        /// at the module the handled state is the new state
        /// </summary>
        internal void StateChanged(GlobalConsts.eTXClockStates p_newState)
        {
            // Only the current state changes here. The initial state is written solely by
            // UpdateInitialValue.
            m_currentTxClockState = p_newState;
        }
        /// <summary>
        /// set the initial value with data coming from the module
        /// </summary>
        /// <param name="p_newState"></param>
        internal void UpdateInitialValue(GlobalConsts.eTXClockStates p_newState)
        {
            this.m_initialTxClockState = p_newState;
        }
        #endregion

        private void cmpTDMPortTxClock_MouseHover(object sender, EventArgs e)
        {
            this.SetTooltip();
        }

        private void cmpTDMPortTxClock_MouseLeave(object sender, EventArgs e)
        {
            // Deactivating hides the tip until the next hover activates it again.
            this.m_tooltip.Active = false;
        }
    }
}
