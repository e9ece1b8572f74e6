namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SectorInfoViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorInfoView : System.Windows.Controls.UserControl
    {
        public SectorInfoView()
        {
            InitializeComponent();
        }
    }
}
