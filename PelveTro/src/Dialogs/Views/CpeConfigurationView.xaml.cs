namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CpeConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeConfigurationView : System.Windows.Controls.UserControl
    {
        public CpeConfigurationView()
        {
            InitializeComponent();
        }
    }
}
