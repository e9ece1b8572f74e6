namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CheckUpdatesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CheckUpdatesView : System.Windows.Controls.UserControl
    {
        public CheckUpdatesView()
        {
            InitializeComponent();
        }
    }
}
