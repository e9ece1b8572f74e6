namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SelectGridColumnsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SelectGridColumnsView : System.Windows.Controls.UserControl
    {
        public SelectGridColumnsView()
        {
            InitializeComponent();
        }
    }
}