namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SystemConfigOutOfSyncViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SystemConfigOutOfSyncView : System.Windows.Controls.UserControl
    {
        public SystemConfigOutOfSyncView()
        {
            InitializeComponent();
        }
    }
}