namespace PelveTro.Shell.Views
{
    /// <summary>The view of MainScreenSyncViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MainScreenSyncView : System.Windows.Controls.UserControl
    {
        public MainScreenSyncView()
        {
            InitializeComponent();
        }
    }
}
