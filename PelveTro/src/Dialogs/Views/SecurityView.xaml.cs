namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SecurityViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SecurityView : System.Windows.Controls.UserControl
    {
        public SecurityView()
        {
            InitializeComponent();
        }
    }
}