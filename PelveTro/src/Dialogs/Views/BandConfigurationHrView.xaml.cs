namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of BandConfigurationHrViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BandConfigurationHrView : System.Windows.Controls.UserControl
    {
        public BandConfigurationHrView()
        {
            InitializeComponent();
        }
    }
}
