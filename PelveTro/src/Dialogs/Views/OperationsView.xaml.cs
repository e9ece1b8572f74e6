namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of OperationsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class OperationsView : System.Windows.Controls.UserControl
    {
        public OperationsView()
        {
            InitializeComponent();
        }
    }
}
