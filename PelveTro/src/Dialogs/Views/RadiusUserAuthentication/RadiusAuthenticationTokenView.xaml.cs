namespace PelveTro.Dialogs.Views.RadiusUserAuthentication
{
    /// <summary>The view of RadiusAuthenticationTokenViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RadiusAuthenticationTokenView : System.Windows.Controls.UserControl
    {
        public RadiusAuthenticationTokenView()
        {
            InitializeComponent();
        }
    }
}