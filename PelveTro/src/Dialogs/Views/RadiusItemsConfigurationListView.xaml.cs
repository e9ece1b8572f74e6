namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RadiusItemsConfigurationListViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RadiusItemsConfigurationListView : System.Windows.Controls.UserControl
    {
        public RadiusItemsConfigurationListView()
        {
            InitializeComponent();
        }
    }
}