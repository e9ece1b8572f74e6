/*
 * Check box that tracks whether its checked state differs from a stored baseline and can be locked
 * read-only. OnCheckedChanged copies Checked into m_currentState, IsDirty compares it with
 * m_initialState, and UpdateInitialValue moves the baseline. Callers set the baseline after
 * loading a value so the box starts clean. While read-only, the box is disabled and
 * OnEnabledChanged stops EnabledChanged from being raised.
 */
using System;
using System.Windows.Forms;
using WmuxCommonCS;

namespace WmuxCommonCS
{
    public class CCheckBox : System.Windows.Forms.CheckBox , IBLControl 
    {
        private bool m_disposed;


        protected bool m_initialState;
        protected bool m_currentState;
        private bool m_isReadOnly;

        #region Component Designer generated code

        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Chains to the parameterless constructor first, so the components container exists before
        /// the box joins the given container and is disposed with it.
        /// </summary>
        public CCheckBox(System.ComponentModel.IContainer container)
            : this()
        {
            container.Add(this);
        }

        public CCheckBox()
        {
            // This call is required by the Windows Form Designer.
            InitializeComponent();

            m_disposed = false;
            m_initialState = false;
            m_currentState = false;

        }

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>

        protected override void Dispose(bool disposing)
        {
            // base.Dispose sits in finally, so the control's own cleanup runs even if disposing
            // the components container throws; m_disposed makes repeated calls skip that
            // container.
            try
            {
                if (!m_disposed)
                {
                    if (disposing)
                    {
                        if (components != null)
                            components.Dispose();
                    }
                    m_disposed = true;
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        #endregion

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        /// <summary>
        /// Records the new state before raising the event, so handlers that read IsDirty already
        /// see the change.
        /// </summary>
        protected override void OnCheckedChanged(System.EventArgs e)
        {
            m_currentState = Checked;
            base.OnCheckedChanged(e);
        }


        protected override void OnEnabledChanged(System.EventArgs e)
        {

            if (m_isReadOnly == false)
                base.OnEnabledChanged(e);
        }

        #region IDirty Member
        public virtual bool IsDirty
        {
            get
            {
                try
                {

                    bool Dirty = false;
                    // Example: the baseline is false and the user ticks the box, so m_currentState
                    // becomes true and IsDirty is true; unticking it makes IsDirty false again.
                    Dirty = !(m_initialState == m_currentState);
                    return Dirty;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false; ;
                }
            }
        }
        /// <summary>
        /// Only moves the baseline and leaves Checked as it is; pass the current state after a save
        /// to make IsDirty false.
        /// </summary>
        public void UpdateInitialValue(bool p_newState)
        {
            try
            {
                m_initialState = p_newState;

            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        #region IBLControl Member

        public bool IsReadOnly
        {
            get
            {
                return m_isReadOnly;
            }
            set
            {
                // Disabling before setting the flag lets this EnabledChanged through. Clearing
                // read-only clears the flag first, so enabling the box again goes through too.
                if (value)
                {
                    Enabled = !value;
                }
                else if (m_isReadOnly)
                {
                    m_isReadOnly = false;
                    Enabled = true;
                }
                m_isReadOnly = value;            

            }
        }
        #endregion
            
    }
}
