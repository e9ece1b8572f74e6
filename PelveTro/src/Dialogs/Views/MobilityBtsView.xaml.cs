namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityBtsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityBtsView : System.Windows.Controls.UserControl
    {
        public MobilityBtsView()
        {
            InitializeComponent();
        }
    }
}
