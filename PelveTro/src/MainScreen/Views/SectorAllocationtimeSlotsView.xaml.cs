namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SectorAllocationtimeSlotsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorAllocationtimeSlotsView : System.Windows.Controls.UserControl
    {
        public SectorAllocationtimeSlotsView()
        {
            InitializeComponent();
        }
    }
}
