namespace PelveTro.Dialogs.Views
{
    /// <summary>The window of BridgeTableViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BridgeTableView : System.Windows.Window
    {
        public BridgeTableView()
        {
            InitializeComponent();
        }
    }
}
