namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ForgotLinkPasswordViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ForgotLinkPasswordView : System.Windows.Controls.UserControl
    {
        public ForgotLinkPasswordView()
        {
            InitializeComponent();
        }
    }
}
