namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChangeUserPasswordViewModel and ChangeWifiPasswordViewModel, named by their UseView attribute.</summary>
    public partial class ChangePasswordView : System.Windows.Controls.UserControl
    {
        public ChangePasswordView()
        {
            InitializeComponent();
        }
    }
}
