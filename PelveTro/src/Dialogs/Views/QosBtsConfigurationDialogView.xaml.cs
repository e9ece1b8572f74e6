namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of QosBtsConfigurationDialogViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class QosBtsConfigurationDialogView : System.Windows.Controls.UserControl
    {
        public QosBtsConfigurationDialogView()
        {
            InitializeComponent();
        }
    }
}