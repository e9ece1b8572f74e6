namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of PtpQosConfigurationDialogViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PtpQosConfigurationDialogView : System.Windows.Controls.UserControl
    {
        public PtpQosConfigurationDialogView()
        {
            InitializeComponent();
        }
    }
}
