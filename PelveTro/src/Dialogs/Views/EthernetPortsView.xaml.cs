namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EthernetPortsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EthernetPortsView : System.Windows.Controls.UserControl
    {
        public EthernetPortsView()
        {
            InitializeComponent();
        }
    }
}
