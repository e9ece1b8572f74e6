namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SyncInfoViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SyncInfoView : System.Windows.Controls.UserControl
    {
        public SyncInfoView()
        {
            InitializeComponent();
        }
    }
}
