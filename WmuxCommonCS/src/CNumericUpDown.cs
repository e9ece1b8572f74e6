using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    /// <summary>
    /// standard numeric control extended with IblControl methods
    /// to control state of handled controls during editing mode
    /// </summary>
    public class CNumericUpDown : NumericUpDown , IBLControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Guards against running the clean-up on a repeated Dispose.
        /// </summary>
        private bool m_disposed;
        /// <summary>
        /// init value for the control set when the control is receiving its content
        /// </summary>
        private decimal m_initialValue;
        /// <summary>
        /// Current value for the control, updated when the value changes
        /// </summary>
        private decimal m_currentValue;
        private bool m_isReadOnly;

        /// <summary>
        /// Registers the control with the designer container so it is disposed with it.
        /// </summary>
        public CNumericUpDown(System.ComponentModel.IContainer container) : this()
        {
            container.Add(this);
        }

        public CNumericUpDown()
        {
            InitializeComponent();
            // Both tracked values start at zero, so the control is clean until Value changes.
            m_disposed = false;
        }

        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            // Only the first call releases components, while base.Dispose runs every time.
            if (!m_disposed)
            {
                if( disposing )
                {
                    if (components != null)
                    {
                        components.Dispose();
                    }
                }
            }
            m_disposed = true;
            base.Dispose( disposing );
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
                    // Decimal equality compares the numeric value, so 1.0 and 1.00 count as equal.
                    l_isDirty = !(m_initialValue.Equals(m_currentValue));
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
        public void UpdateInitialValue(decimal p_newValue)
        {
            try
            {
                // Does not touch Value. After loading, set Value and pass the same number here so
                // the control starts clean.
                m_initialValue = p_newValue;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

        /// <summary>
        /// overrided for handling dirty control
        /// </summary>
        /// <param name="e">eventargs for event</param>
        protected override void OnValueChanged(System.EventArgs e)
        {
            // Recorded before the base raises ValueChanged, so handlers already see the new dirty
            // state. NumericUpDown calls this only when Value actually changes.
            m_currentValue = Value;
                         
            base.OnValueChanged(e);
        }

        /// <summary>
        /// Gets/sets readonly attribute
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
    }
}
