namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of UploadMobilitySettingsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class UploadMobilitySettingsView : System.Windows.Controls.UserControl
    {
        public UploadMobilitySettingsView()
        {
            InitializeComponent();
        }
    }
}