namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SectorUtilizationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorUtilizationView : System.Windows.Controls.UserControl
    {
        public SectorUtilizationView()
        {
            InitializeComponent();
        }
    }
}
