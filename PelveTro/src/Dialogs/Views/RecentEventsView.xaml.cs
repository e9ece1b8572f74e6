namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RecentEventsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RecentEventsView : System.Windows.Controls.UserControl
    {
        public RecentEventsView()
        {
            InitializeComponent();
        }
    }
}