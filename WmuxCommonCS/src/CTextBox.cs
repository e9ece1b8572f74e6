using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    /// <summary>
    /// standard text box extended with IDirtyControl methods
    /// to control state of handled controls during editing mode
    /// </summary>
    public class CTextBox : TextBox , IBLControl
    {
        /// <summary>
        /// Guards against running the clean-up on a repeated Dispose.
        /// </summary>
        private bool m_disposed;
        /// <summary>
        /// init value for the control set when the control is receiving its content
        /// controlled with Text property
        /// </summary>
        private string m_initialValue;
        /// <summary>
        /// Current value for the control set when the control is receiving its content
        /// controlled with Text property
        /// </summary>
        private string m_currentValue;
        private bool m_isReadOnly;

        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

	    /// <summary>
	    /// Registers the box with the designer container so it is disposed with it.
	    /// </summary>
	    public CTextBox(System.ComponentModel.IContainer Container) : this()
	    {
		    //
		    // Required for Windows.Forms Class Composition Designer support
		    //
		    Container.Add(this);
	    }

        //---------------------------------------------------------------------
        //  Constructor
        //---------------------------------------------------------------------
        public CTextBox()
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();

            m_disposed = false;
            m_initialValue = null;
            // Both values null means the box is clean until a value arrives.
            m_currentValue = null;
        }

        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            // Only the first call clears the values and components, and base.Dispose in the
            // finally block always runs.
            try
            {
                if( !m_disposed )
                {
                    if( disposing )
                    {
                        m_initialValue = null;
                        m_currentValue = null;
                        if(components != null)
                        {
                            components.Dispose();
                        }
                    }
                }
                m_disposed = true;
            }
            finally
            {
                base.Dispose( disposing );
            }
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            components = new System.ComponentModel.Container();
        }
        #endregion

        //---------------------------------------------------------------------
        //  Interface IDirtyControl
        //---------------------------------------------------------------------
        /// <summary>
        /// indicates wether the control is in a dirty state
        /// the control is dirty when its value changed
        /// </summary>
        public bool IsDirty
        {
            get
            {
                try
                {
                    bool l_isDirty = false;
                    // No value on either side counts as clean.
                    if (m_initialValue == null && m_currentValue == null)
                    {
                        return l_isDirty;
                    }
                    if (m_initialValue != null && m_currentValue != null)
                    {
                        // Ordinal, case-sensitive comparison: "abc" and "ABC" count as a change.
                        l_isDirty = !(m_initialValue.Equals(m_currentValue));
                    }
                    else
                    {
                        // One side null is a change. For example, if the user types "a" before any
                        // Text is assigned from code, initial stays null and current becomes "a".
                        l_isDirty = true;
                    }

                    return l_isDirty;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }
        /// <summary>
        /// updates the initial value of the control
        /// to indicates if the control is clean or dirty
        /// </summary>
        public void updateInitialValue(string p_newValue)
        {
            try
            {
                // Null is ignored, so the initial value cannot be reset to null here.
                if (p_newValue != null)
                {
                    m_initialValue = p_newValue;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }
        /// <summary>
        /// control value
        /// standard behavior but controlled
        /// </summary>
        public override string Text
        {
            get
            {
                return base.Text;
            }
            set
            {
                if (value != null)
                {
                    // The first non-null assignment also becomes the initial value, so loading
                    // content this way leaves the box clean.
                    if (m_initialValue == null)
                    {
                        m_initialValue = value;
                    }
                    // Set here as well, because base.Text raises TextChanged only when the text
                    // differs from what is shown.
                    m_currentValue = value;
                    base.Text = value;
                }
            }
        }
        /// <summary>
        /// indicated that control is read only
        /// </summary>
        public bool IsReadOnly
        {
            get
            {
                return m_isReadOnly;
            }
            set
            {
                // True disables the box. False enables it again only when it was read-only,
                // otherwise it leaves Enabled as it is.
                if (value == true || m_isReadOnly)
                {
                    this.Enabled = !(value);
                }
                m_isReadOnly = value;
            }
        }

        /// <summary>
        /// overrided for handling dirty control
        /// </summary>
        /// <param name="e">eventhandler of event</param>
        protected override void OnTextChanged(System.EventArgs e)
        {
            // Typed and programmatic changes both land here. The value is taken before the base
            // raises TextChanged, so handlers see the new dirty state.
            m_currentValue = Text;
            base.OnTextChanged(e);
        }
    }
}
