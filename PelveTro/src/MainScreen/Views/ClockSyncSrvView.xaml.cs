namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of ClockSyncSrvViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ClockSyncSrvView : System.Windows.Controls.UserControl
    {
        public ClockSyncSrvView()
        {
            InitializeComponent();
        }
    }
}
