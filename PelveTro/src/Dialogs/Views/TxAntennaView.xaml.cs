namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TxAntennaViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TxAntennaView : System.Windows.Controls.UserControl
    {
        public TxAntennaView()
        {
            InitializeComponent();
        }
    }
}