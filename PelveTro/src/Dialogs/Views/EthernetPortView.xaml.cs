namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EthernetPortViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EthernetPortView : System.Windows.Controls.UserControl
    {
        public EthernetPortView()
        {
            InitializeComponent();
        }
    }
}
