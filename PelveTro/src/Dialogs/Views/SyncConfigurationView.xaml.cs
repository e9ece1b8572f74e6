namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SyncConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SyncConfigurationView : System.Windows.Controls.UserControl
    {
        public SyncConfigurationView()
        {
            InitializeComponent();
        }
    }
}
