namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of WiMaxConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class WiMaxConfigView : System.Windows.Controls.UserControl
    {
        public WiMaxConfigView()
        {
            InitializeComponent();
        }
    }
}