/*
 * Shows a message box on a background thread and disposes a given form once the box is dismissed,
 * so the thread that runs the command is not blocked. The constructor stores the form and the
 * message settings and binds a delegate to ShowMessage. ExecuteCommandInThreadSafeFasion starts
 * that delegate asynchronously, and CallBack ends the call and disposes the form on its owning
 * thread. Dispose only drops the references, after which CallBack leaves the form open.
 */
namespace BraveRo
{
    using System;
    using System.Windows.Forms;
    using WmuxCommonCS;
    using WmuxMVCInterfaces;
    
    // this one opens a .NET WinForms message box and closes the form once the message box is dismissed
    public class CCloseFormAfterMessageCommand : ICommandInThreadSafeFasion, IDisposable
    { 
        /// <summary>
        /// Set by Dispose(bool) so its work runs once.
        /// </summary>
        private bool m_disposed;

        // this delegate allows us to invoke the ShowMessage function asynchronously. 
        // The ShowMessage function lets us show a .NET MessageBox without
        // blocking the calling thread. 
        private DelegateShowMessage m_invokeMe;
        /// <summary>
        /// BeginInvoke on this delegate type takes these four arguments plus a callback and a state
        /// object.
        /// </summary>
        private delegate void DelegateShowMessage(
            string            p_messageText,
            string            p_messageTitle,
            MessageBoxButtons p_messageButton,
            MessageBoxIcon    p_messageIcon); 

        /// <summary>
        /// The form to dispose after the box closes. It is null after Dispose, or after CallBack
        /// has disposed it, and CallBack then treats the call as having nothing to do.
        /// </summary>
        private Form               m_form;
        private string             m_messageText;
        private string             m_messageTitle;
        private MessageBoxButtons  m_messageButton;
        private MessageBoxIcon     m_messageIcon;
       
        public CCloseFormAfterMessageCommand(Form              p_form,
                                             string            p_messageText,
                                             string            p_messageTitle,
                                             MessageBoxButtons p_messageButton,
                                             MessageBoxIcon    p_messageIcon)
        {
            m_form          = p_form;
            m_messageText   = p_messageText;
            m_messageTitle  = p_messageTitle;
            m_messageButton = p_messageButton;
            m_messageIcon   = p_messageIcon;

            m_invokeMe = new DelegateShowMessage(ShowMessage);     
        }

        ~CCloseFormAfterMessageCommand()
        {
            try {                
                Dispose();
                }              
             catch (Exception ex){
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
        }

        public void Dispose()
        {
            Dispose(true);
        }
        
        /// <summary>
        /// Nulls the form and the delegate so the command no longer holds the form; the form itself
        /// is not disposed here.
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try {
                if (!this.m_disposed) {
                    if(disposing) {
                        m_form = null;
                        m_invokeMe = null;
                       }
                    m_disposed = true;
                   }
                }
             catch (Exception ex){
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
        }

        /// <summary>
        /// Runs on the thread used by the asynchronous call. MessageBox.Show blocks that thread
        /// until the user closes the box, and its result is discarded.
        /// </summary>
        private void ShowMessage(string             p_messageText, 
                                string             p_messageTitle, 
                                MessageBoxButtons  p_messageButton, 
                                MessageBoxIcon     p_messageIcon)
        {
            try{                
                MessageBox.Show(p_messageText, p_messageTitle, p_messageButton, p_messageIcon);
               }
            catch (Exception ex){
                 ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        // this function is called when ShowMessage completes     
        private void CallBack(IAsyncResult ar)
        {
            // Runs on the same background thread after ShowMessage returns.
            MethodInvoker m;
            
            try{
                if (m_form == null){
                    return;
                    }

                // EndInvoke completes the call started with BeginInvoke; exceptions inside
                // ShowMessage have already been logged there.
                m_invokeMe.EndInvoke(ar); 

                m = delegate() {
                     m_form.Dispose();  
                     m_form = null;                                                         
                    };

                // A control is disposed on the thread that created it, so the disposal is sent
                // through Invoke when it is called from the background thread.
                if (m_form.InvokeRequired){               
                   m_form.Invoke(m);  
                   }
                else {
                   m();
                   }
                }             
            catch (Exception ex){
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        
        /// <summary>
        /// Each call shows its own message box. The first box to close disposes the form, and later
        /// callbacks find m_form null and return.
        /// </summary>
        public void ExecuteCommandInThreadSafeFasion()
        {
            try{
                // shows the message box asynchronously; CallBack disposes the form 
                // on the thread that created it once the message box is closed. 
                m_invokeMe.BeginInvoke(m_messageText, m_messageTitle, m_messageButton, m_messageIcon, new AsyncCallback(CallBack), null);            
                }
             catch (Exception ex){
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

    }
}
