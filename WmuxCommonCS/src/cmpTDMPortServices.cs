/*
 * TDM port check box that adds nothing of its own except its dirty test. Its appearance,
 * context-menu hooks and sorting by Tag come from cmpTDMPort.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using System.Diagnostics;

namespace WmuxCommonCS
{
    public class cmpTDMPortServices : cmpTDMPort
    {
        public cmpTDMPortServices(System.ComponentModel.IContainer container)
            : base(container)
        {
        }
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
                    // Compares the two inherited state fields and is true exactly when they
                    // differ. For example, initial false and current true gives true.
                    l_valueChanged = !(m_initialState == m_currentState);
                    return l_valueChanged;
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    return false;
                }
            }
        }
    }
}
