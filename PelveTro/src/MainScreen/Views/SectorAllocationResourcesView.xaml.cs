namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SectorAllocationResourcesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorAllocationResourcesView : System.Windows.Controls.UserControl
    {
        public SectorAllocationResourcesView()
        {
            InitializeComponent();
        }
    }
}
