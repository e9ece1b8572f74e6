namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of ClockSyncSrvPtPViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ClockSyncSrvPtPView : System.Windows.Controls.UserControl
    {
        public ClockSyncSrvPtPView()
        {
            InitializeComponent();
        }
    }
}
