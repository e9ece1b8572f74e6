namespace PelveTro.Dialogs.Views.Pages
{
    /// <summary>The view of SysLogConfigurationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SysLogConfigurationView : System.Windows.Controls.UserControl
    {
        public SysLogConfigurationView()
        {
            InitializeComponent();
        }
    }
}