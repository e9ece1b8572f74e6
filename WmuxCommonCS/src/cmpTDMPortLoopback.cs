using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;

namespace WmuxCommonCS
{
    /// <summary>
    /// Port showing the loopback state. m_isLocal chooses between the local and remote images.
    /// </summary>
    public class cmpTDMPortLoopback : cmpTDMPort
    {
        //---------------------------------------------------------------------
        //  Atributes
        //---------------------------------------------------------------------
        /// <summary>
        /// ref the state of the module at first run
        /// </summary>
        private GlobalConsts.eLoopback m_initialLoopbackState;
        /// <summary>
        /// ref the current state of the module
        /// </summary>
        private GlobalConsts.eLoopback m_currentLoopbackState;

        /// <summary>
        /// ref wether the image can be displayed localy or remotely
        /// </summary>
        private bool m_isLocal;

        public cmpTDMPortLoopback(System.ComponentModel.IContainer container, bool p_isLocal)
            : base(container)
        {
            this.m_isLocal = p_isLocal;
            // Both states start at eLoopbackNone, so a new port is clean.
            this.m_initialLoopbackState = GlobalConsts.eLoopback.eLoopbackNone;
            this.m_currentLoopbackState = GlobalConsts.eLoopback.eLoopbackNone;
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
                    // Any difference between the initial and current state, eLoopbackNone
                    // included, is reported as a change.
                    if (this.m_initialLoopbackState != this.m_currentLoopbackState)
                    {
                        l_valueChanged = !(this.m_initialLoopbackState == this.m_currentLoopbackState);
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
        /// get the current state of this control
        /// </summary>
        public GlobalConsts.eLoopback CurrentLoopbackState
        {
            get
            {
                // Returns the user's choice only while it counts as a change, otherwise the
                // initial state. E.g. initial eLoopbackNone with any other current value gives
                // the current value.
                if (this.IsDirty)
                {
                    return this.m_currentLoopbackState;
                }
                else
                {
                    return this.m_initialLoopbackState;
                }
            }
        }
        
        /// <summary>
        /// Eventhandler which allows right klick on control 
        /// </summary>
        /// <param name="mevent"></param>
        protected override void OnMouseDown(MouseEventArgs mevent)
        {
            if (mevent.Button == MouseButtons.Right)
            {
                // Right-click focuses the port, so the ItemClicked handler, which acts only when
                // this port is focused, applies the choice to it.
                this.Focus();
            }
            base.OnMouseDown(mevent);
        }
        #endregion
        #region setter
        /// <summary>
        /// must be called only after a module query, to update the initial state of the control
        /// at the module the handled state is the new state
        /// </summary>
        internal void StateChanged(GlobalConsts.eLoopback p_newState)
        {
            // Sets only the current state. UpdateInitialValue alone writes the initial one.
            m_currentLoopbackState = p_newState;
        }
        /// <summary>
        /// set the initial value with data coming from the module
        /// </summary>
        /// <param name="p_newState"></param>
        internal void UpdateInitialValue(GlobalConsts.eLoopback p_newState)
        {
            this.m_initialLoopbackState = p_newState;
            // The current state starts from the module's too, so a port the user leaves alone
            // stays clean.
            this.m_currentLoopbackState = p_newState;
        }
        #endregion

        #region Eventhandlers
        /// <summary>
        /// set the new state of the loopback port and its image
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected override void ContextMenuStrip_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            base.ContextMenuStrip_ItemClicked(sender, e);
            try
            {
                ToolStripMenuItem l_sender = e.ClickedItem as ToolStripMenuItem;
                // The item Tag must be an eLoopback value and this Tag a boxed int port number.
                // Casting failures are logged.
                if ((l_sender.Tag != null) && (this.Focused == true))
                {
                    this.Image = ctlTDMPortsLoopback.GetLoopbackImage((GlobalConsts.eLoopback)l_sender.Tag, (int)this.Tag, this.m_isLocal);
                    this.StateChanged((GlobalConsts.eLoopback)l_sender.Tag);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion
    }
}
