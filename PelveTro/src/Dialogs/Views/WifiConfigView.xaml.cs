namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of WifiConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class WifiConfigView : System.Windows.Controls.UserControl
    {
        public WifiConfigView()
        {
            InitializeComponent();
        }
    }
}