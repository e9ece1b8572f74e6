namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TxAntennaOsuViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TxAntennaOsuView : System.Windows.Controls.UserControl
    {
        public TxAntennaOsuView()
        {
            InitializeComponent();
        }
    }
}