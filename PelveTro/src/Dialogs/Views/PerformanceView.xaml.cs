namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of PerformanceViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PerformanceView : System.Windows.Controls.UserControl
    {
        public PerformanceView()
        {
            InitializeComponent();
        }
    }
}
