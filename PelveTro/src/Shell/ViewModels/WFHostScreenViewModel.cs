/*
 * Wraps a WinForms sector dialog as a Caliburn screen. It listens for the form's close request and
 * turns it into a deactivation. The first deactivation unsubscribes, disposes the form and runs
 * CloseItem. The default CloseItem deactivates again, and that second pass calls TryClose. The
 * form can veto closing through CanClose.
 */
using System;
using System.Windows;
using Caliburn.Micro;
using WmuxDALIntefaces;
using BrireNor.WinForm;

namespace PelveTro.Shell.ViewModels
{
    public class WFHostScreenViewModel : Screen, IWFHostScreenViewModel, IMultiWindowItem
    {
        #region Ctor

        public WFHostScreenViewModel(ISectorDialog form) : this(form, null)
        {
        }

        public WFHostScreenViewModel(ISectorDialog form, Action closeAction)
        {
            WFDialog = form;
            form.WinFormMesage += formType_WinFormMesage;
            // With no close action given, CloseItem re-enters Deactivate(true). Because
            // m_deactivated is already true by then, that pass goes to TryClose.
            CloseItem = closeAction ?? (() => ((IDeactivate)this).Deactivate(true));
            m_deactivated = false;
        }
        #endregion

        private void formType_WinFormMesage(IWinFormMainEventArgs e)
        {
            if (e.IsCloseRequired)
            {
                ((IDeactivate)this).Deactivate(true);
            }
        }
        #region Angel
        protected override void OnDeactivate(bool close)
        {
            // The flag makes unsubscribe, Dispose and CloseItem happen at most once per instance.
            if (!m_deactivated)
            {
                WFDialog.WinFormMesage -= formType_WinFormMesage;
                WFDialog.Dispose();
                m_deactivated = true;
                CloseItem();
            }
            else
            {
                TryClose();
            }
        }

        public override void CanClose(Action<bool> callback)
        {
            // When the form refuses, the callback is never invoked, so the close is neither
            // confirmed nor rejected.
            if (!WFDialog.CanClose())
                return;
            base.CanClose(callback);
        }

        #endregion

        public ISectorDialog WFDialog { get; private set; }

        public Action CloseItem { get; set; }

        private bool m_isOnTop;

        public bool IsOnTop
        {
            get { return m_isOnTop; }
            private set
            {
                m_isOnTop = value;
                NotifyOfPropertyChange(() => (IsOnTop));
            }
        }

        public void BringToFront()
        {
            // Setting true then false raises two change notifications, even though the value ends
            // as false.
            IsOnTop = true;
            IsOnTop = false;
        }

        void IMultiWindowItem.TryClose()
        {
            ((IDeactivate)this).Deactivate(true);
        }

        private bool m_deactivated;
    }
}
