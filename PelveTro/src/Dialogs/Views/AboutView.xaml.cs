namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of AboutViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class AboutView : System.Windows.Controls.UserControl
    {
        public AboutView()
        {
            InitializeComponent();
        }
    }
}
