namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RegisterCpeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RegisterCpeView : System.Windows.Controls.UserControl
    {
        public RegisterCpeView()
        {
            InitializeComponent();
        }
    }
}