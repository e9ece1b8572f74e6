namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EditTrapDestinationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EditTrapDestinationView : System.Windows.Controls.UserControl
    {
        public EditTrapDestinationView()
        {
            InitializeComponent();
        }
    }
}
