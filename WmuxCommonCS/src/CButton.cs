using System;
using System.Windows.Forms;
using WmuxCommonCS;

namespace WmuxCommonCS
{
    public class CButton : System.Windows.Forms.Button , IBLControl
    {
        private bool m_isReadOnly;

        /// <summary>
        /// While read-only, EnabledChanged is not raised, so handlers never see later enable
        /// changes.
        /// </summary>
        protected override void OnEnabledChanged(System.EventArgs e)
        {

            if (!m_isReadOnly)
            {
                base.OnEnabledChanged(e);
            }
            
        }
        
        /// <summary>
        /// A button holds no editable value, so it is never dirty.
        /// </summary>
        public bool IsDirty
        {
            get
            {
                return false;
            }

        }

        public bool IsReadOnly
        {
            get
            {
                return m_isReadOnly;
            }
            set
            {

                // Enabled is cleared before the flag is set, so this disable still raises
                // EnabledChanged. Clearing read-only clears the flag first, so enabling the
                // button again raises it too.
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
    }
}
