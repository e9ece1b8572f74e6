namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CpeDirectConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeDirectConfigurationView : System.Windows.Controls.UserControl
    {
        public CpeDirectConfigurationView()
        {
            InitializeComponent();
        }
    }
}
