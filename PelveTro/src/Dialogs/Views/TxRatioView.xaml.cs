namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TxRatioViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TxRatioView : System.Windows.Controls.UserControl
    {
        public TxRatioView()
        {
            InitializeComponent();
        }
    }
}