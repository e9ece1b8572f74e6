namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TxAntennaHbsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TxAntennaHbsView : System.Windows.Controls.UserControl
    {
        public TxAntennaHbsView()
        {
            InitializeComponent();
        }
    }
}