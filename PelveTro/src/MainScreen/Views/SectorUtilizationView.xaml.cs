namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SectorUtilizationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorUtilizationView : System.Windows.Controls.UserControl
    {
        public SectorUtilizationView()
        {
            InitializeComponent();
            // The model's load-time setup runs when the view is loaded.
            Loaded += (sender, e) => ((ViewModels.SectorUtilizationViewModel)DataContext).OnLoaded();
        }
    }
}
