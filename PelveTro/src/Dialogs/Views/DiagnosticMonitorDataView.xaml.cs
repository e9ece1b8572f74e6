namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of DiagnosticMonitorDataViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class DiagnosticMonitorDataView : System.Windows.Controls.UserControl
    {
        public DiagnosticMonitorDataView()
        {
            InitializeComponent();
        }
    }
}
