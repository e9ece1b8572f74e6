namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EncryptCommunityViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EncryptCommunityView : System.Windows.Controls.UserControl
    {
        public EncryptCommunityView()
        {
            InitializeComponent();
        }
    }
}
