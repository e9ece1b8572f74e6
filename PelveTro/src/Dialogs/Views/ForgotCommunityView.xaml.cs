namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ForgotCommunityViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ForgotCommunityView : System.Windows.Controls.UserControl
    {
        public ForgotCommunityView()
        {
            InitializeComponent();
        }
    }
}
