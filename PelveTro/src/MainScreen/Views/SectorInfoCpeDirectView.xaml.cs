namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SectorInfoCpeDirectViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorInfoCpeDirectView : System.Windows.Controls.UserControl
    {
        public SectorInfoCpeDirectView()
        {
            InitializeComponent();
        }
    }
}
