namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SystemConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SystemConfigView : System.Windows.Controls.UserControl
    {
        public SystemConfigView()
        {
            InitializeComponent();
        }
    }
}