namespace PelveTro.Config.ViewModel
{
    /// <summary>The view of CpeEthernetOutOfSyncViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeEthernetOutOfSyncView : System.Windows.Controls.UserControl
    {
        public CpeEthernetOutOfSyncView()
        {
            InitializeComponent();
        }
    }
}
