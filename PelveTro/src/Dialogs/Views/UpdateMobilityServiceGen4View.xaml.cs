namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of UpdateMobilityServiceGen4ViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class UpdateMobilityServiceGen4View : System.Windows.Controls.UserControl
    {
        public UpdateMobilityServiceGen4View()
        {
            InitializeComponent();
        }
    }
}