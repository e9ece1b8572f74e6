using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;

namespace WmuxCommonCS
{
    /// <summary>
    /// Display-only port for trunk status. OnCheckedChanged and OnClick are overridden empty, so
    /// clicks never toggle it, Click and CheckedChanged are never raised, and the colour never
    /// changes.
    /// </summary>
    public class cmpTDMPortMonitor : cmpTDMPort
    {
        //---------------------------------------------------------------------
        //  Atributes
        //---------------------------------------------------------------------
        /// <summary>
        /// ref the state of the module at first run
        /// </summary>
        private GlobalConsts.eTrunkStatus m_initialTrunkStatus;
        /// <summary>
        /// ref the current state of the module
        /// </summary>
        private GlobalConsts.eTrunkStatus m_currentTrunkStatus;
        /// <summary>
        /// ref the state of loopback, used to compose the tooltip
        /// </summary>
        private GlobalConsts.eLoopback m_loopbackStatus;

        public cmpTDMPortMonitor(System.ComponentModel.IContainer container)
            : base(container)
        {
            // The trunk status fields keep their enum defaults until set.
            this.m_loopbackStatus = GlobalConsts.eLoopback.eLoopbackNone;
        }
        /// <summary>
        /// indicates wether the control has changed or not
        /// </summary>
        public override bool IsDirty
        {
            // Always clean. The initial trunk status is stored but never compared.
            get
            {
                try
                {
                    //there is no dirty state on a monitor port
                    return false;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }
        /// <summary>
        /// return the current state of the trunk
        /// this method must be used to get the proper state
        /// in the dlg the currentstate is used to determine state
        /// </summary>
        public GlobalConsts.eTrunkStatus CurrentTrunkStatus
        {
            get
            {
                return m_currentTrunkStatus;
            }
            // Only stores the value; nothing is redrawn here.
            set
            {
                this.m_currentTrunkStatus = value;
            }
        }
        /// <summary>
        /// indicate the loopback activated on the module
        /// </summary>
        public GlobalConsts.eLoopback LoopbackStatus
        {
            get
            {
                return m_loopbackStatus;
            }
            set
            {
                this.m_loopbackStatus = value;
            }
        }

        #region setter
        /// <summary>
        /// set the initial value with data coming from the module
        /// </summary>
        /// <param name="p_newState"></param>
        internal void UpdateInitialValue(GlobalConsts.eTrunkStatus p_newState)
        {
            try
            {
                // Stored only; IsDirty never reads it.
                m_initialTrunkStatus = p_newState;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion
        #region handler

        /// <summary>
        /// Eventhandler zum "CheckedChanged" Event, welches nicht bei einem 
        /// monitor port wirksam sein soll.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnCheckedChanged(EventArgs e)
        {

        }

        /// <summary>
        /// Eventhandler zum "Click" Event, welches nicht bei einem 
        /// monitor port wirksam sein soll.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnClick(EventArgs e)
        {

        }
        #endregion
    }
}
