namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CommunityViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CommunityView : System.Windows.Controls.UserControl
    {
        public CommunityView()
        {
            InitializeComponent();
        }
    }
}
