namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RadiusUserAuthenticationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RadiusUserAuthenticationView : System.Windows.Controls.UserControl
    {
        public RadiusUserAuthenticationView()
        {
            InitializeComponent();
        }
    }
}