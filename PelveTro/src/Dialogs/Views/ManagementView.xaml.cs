namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ManagementViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ManagementView : System.Windows.Controls.UserControl
    {
        public ManagementView()
        {
            InitializeComponent();
        }
    }
}
