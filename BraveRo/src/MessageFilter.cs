/*
 * Intercepts F1 key-down messages before dispatch, opens context help for the control they were
 * sent to, and consumes the key; every other message passes through untouched.
 */
using System.Windows.Forms;

namespace BraveRo
{
    public class MessageFilter : IMessageFilter
    {
        #region IMessageFilter Members

        bool IMessageFilter.PreFilterMessage(ref Message m)
        {
            switch (m.Msg)
            {
                case 0x100: // WM_KEYDOWN
                    // WParam carries the virtual key code of the pressed key.
                    if ((int)m.WParam == (int)System.Windows.Forms.Keys.F1)
                    {
                        WmuxCommonCS.HelpUtility.ShowContextHelp(Control.FromHandle(m.HWnd), false);
                        return true;
                    }

                    break;
            }

            return false;
        }

        #endregion
    }
}
