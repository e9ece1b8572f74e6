namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChangeLinkPasswordViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ChangeLinkPasswordView : System.Windows.Controls.UserControl
    {
        public ChangeLinkPasswordView()
        {
            InitializeComponent();
        }
    }
}
