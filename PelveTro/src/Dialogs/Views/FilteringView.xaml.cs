namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of FilteringViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class FilteringView : System.Windows.Controls.UserControl
    {
        public FilteringView()
        {
            InitializeComponent();
        }
    }
}
