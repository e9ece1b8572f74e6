namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RssHoSyncLossThresholdViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RssHoSyncLossThresholdView : System.Windows.Controls.UserControl
    {
        public RssHoSyncLossThresholdView()
        {
            InitializeComponent();
        }
    }
}