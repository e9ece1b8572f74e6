namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of QosCpeConfigurationDialogViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class QosCpeConfigurationDialogView : System.Windows.Controls.UserControl
    {
        public QosCpeConfigurationDialogView()
        {
            InitializeComponent();
        }
    }
}