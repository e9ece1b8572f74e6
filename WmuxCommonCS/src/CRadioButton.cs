using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;

namespace WmuxCommonCS
{
    /// <summary>
    /// Standard Radiobutton extendet with IBLControl methods
    /// to control state of handled controls during editing mode
    /// </summary>
    public class CRadioButton : RadioButton , IBLControl
    {
        /// <summary>
        /// control behavior
        /// </summary>
        private bool m_disposed;
        /// <summary>
        /// init value for the control set when the control is receiving its content
        /// controlled with Checked property
        /// </summary>
        private bool m_initialState;
        /// <summary>
        /// current value for the control set when the control is receiving its content
        /// controlled with Checked property
        /// </summary>
        private bool m_currentState;
        /// <summary>
        /// Readonly control behavior
        /// </summary>
        private bool m_isReadOnly;
        /// <summary>
        /// the tooltip extends the standard control
        /// </summary>
        private ToolTip m_tooltip;
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components;

	    /// <summary>
	    /// Registers the button with the designer container so it is disposed with it.
	    /// </summary>
	    public CRadioButton(System.ComponentModel.IContainer container) : this()
	    {
		    //
		    // Required for Windows.Forms Class Composition Designer support
		    //
		    container.Add(this);
	    }

        //---------------------------------------------------------------------
        //  Constructor
        //---------------------------------------------------------------------
        public CRadioButton()
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();

            m_disposed = false;
            m_initialState = false;
            // Both states start unchecked, so the button is clean until Checked becomes true or
            // UpdateInitialValue sets a different initial state.
            m_currentState = false;
            // The tooltip is not added to components, so Dispose clears its entries separately.
            this.m_tooltip = new ToolTip();
        }

        /// <summary>
        /// handle Dispose
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            try
            {
                // Only the first call clears tooltip and components, and base.Dispose in the
                // finally block always runs.
                if (!m_disposed)
                {
                    if (disposing)
                    {
                        if (m_tooltip != null)
                        {
                            m_tooltip.RemoveAll();
                        }
                        if (components != null)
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
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion

        //---------------------------------------------------------------------
        //  Methods
        //---------------------------------------------------------------------
        /// <summary>
        /// handle the controls check change event
        /// standard behavior but controlled
        /// </summary>
        /// <param name="e">event arguments</param>
        protected override void OnCheckedChanged(EventArgs e)
        {
            // Recorded before the base raises CheckedChanged, so handlers see the new dirty state.
            // In a group, a sibling that loses its check also passes through here, so every button
            // tracks its own state.
            m_currentState = Checked;
            base.OnCheckedChanged(e);
        }

        /// <summary>
        /// updates the initial status of the control
        /// to indicates if the control is clean or dirty
        /// </summary>
        public void UpdateInitialValue(bool p_newState)
        {
            try
            {
                // Does not change Checked. Pass the state just loaded so the button starts clean.
                m_initialState = p_newState;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }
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
                    l_isDirty = !(m_initialState == m_currentState);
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
                // True disables the button. False enables it again only when it was read-only,
                // otherwise it keeps Enabled as it is.
                if (value == true || m_isReadOnly)
                {
                    this.Enabled = !(value);
                }
                m_isReadOnly = value;
            }
        }

        /// <summary>
        /// shows the tooltip text for the given duration
        /// </summary>
        /// <param name="p_text"></param>
        /// <param name="p_duration"></param>
        public void ShowTooltip(string p_text, int p_duration)
        {
            // Duration is in milliseconds, e.g. 3000 keeps the text up for three seconds.
            this.m_tooltip.Show(p_text, this, p_duration);
        }    
    }
}
