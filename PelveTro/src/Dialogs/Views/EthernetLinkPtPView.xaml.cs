namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EthernetLinkPtPViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EthernetLinkPtPView : System.Windows.Controls.UserControl
    {
        public EthernetLinkPtPView()
        {
            InitializeComponent();
        }
    }
}
