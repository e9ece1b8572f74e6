namespace PelveTro.Dialogs.Views.LicenseActivation
{
    /// <summary>The view of LicenseActivationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LicenseActivationView : System.Windows.Controls.UserControl
    {
        public LicenseActivationView()
        {
            InitializeComponent();
        }
    }
}