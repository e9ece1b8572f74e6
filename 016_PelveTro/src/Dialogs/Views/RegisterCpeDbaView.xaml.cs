namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RegisterCpeDbaViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RegisterCpeDbaView : System.Windows.Controls.UserControl
    {
        public RegisterCpeDbaView()
        {
            InitializeComponent();
        }
    }
}