namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityLevelsTableBtsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityLevelsTableBtsView : System.Windows.Controls.UserControl
    {
        public MobilityLevelsTableBtsView()
        {
            InitializeComponent();
        }
    }
}
