using System;
using System.Windows;
using BraveRo.Dialogs.ViewModels;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// The ways the device dialogs close themselves: when the operations page asks (reset, restore),
    /// when the unit becomes unreachable (with a message) or when an apply fails.
    /// </summary>
    internal partial class ConfigurationViewModel
    {
        protected delegate void ClosureHandler(bool close, string message = null);

        private ClosureHandler _closureEvent;

        /// <summary>Closes the dialog after showing the message (when there is one).</summary>
        protected ClosureHandler m_closureEvent
        {
            get { return _closureEvent ?? (_closureEvent = CloseWithMessage); }
            set { _closureEvent = value; }
        }

        private void CloseWithMessage(bool close, string message = null)
        {
            if (!string.IsNullOrEmpty(message))
            {
                MessageBoxViewModel.Show(message, string.Empty, MessageBoxButton.OK, MessageBoxImage.None, false, null);
            }
            if (close)
            {
                IsBusy = false;
                TryClose();
            }
        }

        protected void CloseSession()
        {
            m_closureEvent(true);
        }

        protected void TryCloseWindow()
        {
            m_closureEvent(true);
        }

        protected void TryCloseView(bool navigateApply)
        {
            m_closureEvent(true);
        }

        /// <summary>An apply failed (the unit does not answer): tell the user and close.</summary>
        protected void ErrorApplying(string message)
        {
            m_closureEvent(true, message);
        }

        /// <summary>The unit is being reset or shut down: the dialog can't go on.</summary>
        protected void ShutdownMessage()
        {
            m_closureEvent(true, GlobalResource.DialogWillBeClosed);
        }

        /// <summary>Shows the message; OK closes the dialog.</summary>
        protected void MessageBox(string message, System.Windows.Forms.DialogResult result)
        {
            m_closureEvent(result == System.Windows.Forms.DialogResult.OK, message);
        }
    }
}
