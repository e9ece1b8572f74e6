namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of SyncUnitViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SyncUnitView : System.Windows.Controls.UserControl
    {
        public SyncUnitView()
        {
            InitializeComponent();
        }
    }
}
