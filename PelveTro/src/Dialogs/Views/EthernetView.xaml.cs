namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EthernetViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EthernetView : System.Windows.Controls.UserControl
    {
        public EthernetView()
        {
            InitializeComponent();
        }
    }
}
