namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of HsmDetailsMonitorViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class HsmDetailsMonitorView : System.Windows.Controls.UserControl
    {
        public HsmDetailsMonitorView()
        {
            InitializeComponent();
        }
    }
}
