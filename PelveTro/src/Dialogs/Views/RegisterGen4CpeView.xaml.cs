namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RegisterGen4CpeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RegisterGen4CpeView : System.Windows.Controls.UserControl
    {
        public RegisterGen4CpeView()
        {
            InitializeComponent();
        }
    }
}