namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SyncServiceViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SyncServiceView : System.Windows.Controls.UserControl
    {
        public SyncServiceView()
        {
            InitializeComponent();
        }
    }
}
