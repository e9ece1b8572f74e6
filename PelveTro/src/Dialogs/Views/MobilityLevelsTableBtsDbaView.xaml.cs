namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MobilityLevelsTableBtsDbaViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MobilityLevelsTableBtsDbaView : System.Windows.Controls.UserControl
    {
        public MobilityLevelsTableBtsDbaView()
        {
            InitializeComponent();
        }
    }
}
