namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of UserEventDescriptionViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class UserEventDescriptionView : System.Windows.Controls.UserControl
    {
        public UserEventDescriptionView()
        {
            InitializeComponent();
        }
    }
}