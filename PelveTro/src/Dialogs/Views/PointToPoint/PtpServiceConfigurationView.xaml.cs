namespace PelveTro.Dialogs.Views.PointToPoint
{
    /// <summary>The view of PtpServiceConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PtpServiceConfigurationView : System.Windows.Controls.UserControl
    {
        public PtpServiceConfigurationView()
        {
            InitializeComponent();
        }
    }
}