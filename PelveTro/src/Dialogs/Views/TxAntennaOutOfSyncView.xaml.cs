namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TxAntennaOutOfSyncViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TxAntennaOutOfSyncView : System.Windows.Controls.UserControl
    {
        public TxAntennaOutOfSyncView()
        {
            InitializeComponent();
        }
    }
}