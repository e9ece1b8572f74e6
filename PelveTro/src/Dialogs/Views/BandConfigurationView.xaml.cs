namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of BandConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BandConfigurationView : System.Windows.Controls.UserControl
    {
        public BandConfigurationView()
        {
            InitializeComponent();
        }
    }
}
