namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of UpdateMobilityServiceViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class UpdateMobilityServiceView : System.Windows.Controls.UserControl
    {
        public UpdateMobilityServiceView()
        {
            InitializeComponent();
        }
    }
}