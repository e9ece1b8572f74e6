namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of GetDiagnosticsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class GetDiagnosticsView : System.Windows.Controls.UserControl
    {
        public GetDiagnosticsView()
        {
            InitializeComponent();
        }
    }
}
