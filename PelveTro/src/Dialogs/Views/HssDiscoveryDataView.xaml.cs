namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of HssDiscoveryDataViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class HssDiscoveryDataView : System.Windows.Controls.UserControl
    {
        public HssDiscoveryDataView()
        {
            InitializeComponent();
        }
    }
}
