namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of UpdatesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class UpdatesView : System.Windows.Controls.UserControl
    {
        public UpdatesView()
        {
            InitializeComponent();
        }
    }
}
