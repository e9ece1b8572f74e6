namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of PreferencesScreenViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PreferencesScreenView : System.Windows.Controls.UserControl
    {
        public PreferencesScreenView()
        {
            InitializeComponent();
        }
    }
}
