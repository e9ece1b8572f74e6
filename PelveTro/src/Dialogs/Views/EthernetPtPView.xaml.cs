namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EthernetPtPViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EthernetPtPView : System.Windows.Controls.UserControl
    {
        public EthernetPtPView()
        {
            InitializeComponent();
        }
    }
}
