namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EthernetSyncViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EthernetSyncView : System.Windows.Controls.UserControl
    {
        public EthernetSyncView()
        {
            InitializeComponent();
        }
    }
}
