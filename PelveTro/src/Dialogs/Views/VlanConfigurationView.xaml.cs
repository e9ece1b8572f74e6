namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of VlanConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class VlanConfigurationView : System.Windows.Controls.UserControl
    {
        public VlanConfigurationView()
        {
            InitializeComponent();
        }
    }
}