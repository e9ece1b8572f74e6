namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ActivationWizardViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ActivationWizardView : System.Windows.Controls.UserControl
    {
        public ActivationWizardView()
        {
            InitializeComponent();
        }
    }
}
