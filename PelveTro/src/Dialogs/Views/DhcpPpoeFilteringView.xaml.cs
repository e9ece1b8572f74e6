namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of DhcpPpoeFilteringViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class DhcpPpoeFilteringView : System.Windows.Controls.UserControl
    {
        public DhcpPpoeFilteringView()
        {
            InitializeComponent();
        }
    }
}
