namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of AutomatiAntennaAlignmentConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class AutomatiAntennaAlignmentConfigView : System.Windows.Controls.UserControl
    {
        public AutomatiAntennaAlignmentConfigView()
        {
            InitializeComponent();
        }
    }
}
