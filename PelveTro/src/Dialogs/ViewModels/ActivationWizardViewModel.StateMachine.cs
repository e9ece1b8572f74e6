using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal partial class ActivationWizardViewModel
    {
        /// <summary>
        /// The BTS's state machine: when the link to the unit is lost the activation can't go on,
        /// so the wizard closes (on the UI thread).
        /// </summary>
        private void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            if ((BtsEventID)e.EventID == BtsEventID.NoLink)
            {
                System.Windows.Threading.Dispatch.OnUiThread(() => TryClose());
            }
        }
    }
}
