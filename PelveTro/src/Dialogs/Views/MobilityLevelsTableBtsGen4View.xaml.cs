namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityLevelsTableBtsGen4ViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityLevelsTableBtsGen4View : System.Windows.Controls.UserControl
    {
        public MobilityLevelsTableBtsGen4View()
        {
            InitializeComponent();
        }
    }
}
