namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of DeregisterWithSuspendDialogViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class DeregisterWithSuspendDialogView : System.Windows.Controls.UserControl
    {
        public DeregisterWithSuspendDialogView()
        {
            InitializeComponent();
        }
    }
}
