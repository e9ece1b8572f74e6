using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    /// <summary>
    /// standard combobox extended with IDirtyControl methods
    /// to control state of handled controls during editing mode
    /// </summary>
    public class CComboBox : ComboBox , IBLControl
    {
        /// <summary>
        /// Set once Dispose has run, so a second Dispose call skips the clean-up and only reaches
        /// the base class.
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
        /// control event, not founded
        /// </summary>
        public event NotFoundedEventHandler NotFounded;
        
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

	    /// <summary>
	    /// Registers the combo with the designer container so it is disposed with it. A null
	    /// container throws only after the control is fully built.
	    /// </summary>
	    public CComboBox(System.ComponentModel.IContainer Container) : this()
	    {
		    //
		    // Required for Windows.Forms Class Composition Designer support
		    //
		    Container.Add(this);
	    }

        //---------------------------------------------------------------------
        //  Constructor
        //---------------------------------------------------------------------
        public CComboBox()
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();

            m_disposed = false;
            m_initialValue = null;
            m_currentValue = null;
            // DropDownList stops the user from typing free text; only listed items can be chosen.
            this.DropDownStyle = ComboBoxStyle.DropDownList;
        }

        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            // base.Dispose sits in the finally block, so the base class is released even if the
            // clean-up above throws.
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
                    // Neither value ever set: the control counts as clean.
                    if (m_initialValue == null && m_currentValue == null)
                    {
                        return l_isDirty;
                    }
                    // string.Equals is ordinal and case-sensitive, so "1.000" and "1.0" count as a
                    // change.
                    if (m_initialValue != null && m_currentValue != null)
                    {
                        l_isDirty = !(m_initialValue.Equals(m_currentValue));
                    }
                    else
                    {
                        // One side null counts as a change, e.g. an initial value from
                        // updateInitialValue with no Text assigned yet.
                        l_isDirty = true;
                    }

                    return l_isDirty;
                }
                catch (Exception ex)
                {
                    // Any failure is logged and reported as clean, so callers never get an
                    // exception from this getter.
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
                // Null is ignored, so the initial value can never be cleared back to null here.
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
                // Returns the tracked value, not the text shown by the base combobox. It stays
                // null until a non-null Text is assigned.
                return m_currentValue;
            }
            set
            {
                // Null is ignored. The first non-null value also becomes the initial value, so the
                // first assignment leaves the control clean; later ones are compared against it.
                if (value != null)
                {
                    if (m_initialValue == null)
                    {
                        m_initialValue = value;
                    }
                    m_currentValue = value;
                    base.Text = value;
                }
            }
        }
        /// <summary>
        /// Windows' combo box gives Text the chosen item's text before it raises SelectedIndexChanged;
        /// Mono's list-style combo box does not set Text, so the item's text is given to it here.
        /// </summary>
        protected override void OnSelectedIndexChanged(EventArgs e)
        {
            if (SelectedIndex != -1)
            {
                Text = GetItemText(Items[SelectedIndex]);
            }
            base.OnSelectedIndexChanged(e);
        }
        /// <summary>
        /// The window is made with Text as its caption: Windows takes a null one, Mono's X11 driver
        /// does not, so an unset Text is given to it as empty.
        /// </summary>
        protected override CreateParams CreateParams
        {
            get
            {
                CreateParams cp = base.CreateParams;
                if (cp.Caption == null)
                {
                    cp.Caption = string.Empty;
                }
                return cp;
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
                // True disables the control. False enables it again only when it was read-only,
                // otherwise it leaves Enabled as it is.
                if (value == true || m_isReadOnly)
                {
                    this.Enabled = !(value);
                }
                m_isReadOnly = value;
            }
        }

        /// <summary>
        /// this method is provided for testing frames
        /// from a combobox we have to check if we found the item value in the comboContent.
        /// in the right application we do not have to display item with opened losses
        /// </summary>
        /// <param name="value">wanted item</param>
        /// <returns>true if found the wanted item</returns>
        public bool FoundValue(string value)
        {
            int index = 0;
            bool find = true;

            // Non-numeric input is reported through NotFounded and leaves the selection untouched.
            if (GlobalMethods.IsNumeric(value) == false)
            {
                find = false;
                if (NotFounded!= null)
                {
                    NotFounded.Invoke(value);
                }
            }
            else
            {
                // Values above 1000 are divided by 1000 before lookup. Both branches format with
                // three decimals in the current culture: "2048" looks for "2.048", "64" for
                // "64.000", and "1000" itself for "1000.000".
                if (Convert.ToDouble(value) > 1000)
                {
                    index = this.FindStringExact(string.Format("{0:0.000}", Convert.ToDouble(value) / 1000));
                }
                else
                {
                    index = this.FindStringExact(string.Format("{0:0.000}", Convert.ToDouble(value)));
                }

                // When nothing matches, index is -1, and assigning it clears the current
                // selection.
                if (this.SelectedIndex != index)
                {
                    this.SelectedIndex = index;
                }

                if (index == -1)
                {
                    find = false;
                    if (NotFounded!= null)
                    {
                        NotFounded.Invoke(value);
                    }
                }
            }
            return find;
        }
        
    }
}
