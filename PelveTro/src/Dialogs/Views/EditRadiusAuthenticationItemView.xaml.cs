namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EditRadiusAuthenticationItemViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EditRadiusAuthenticationItemView : System.Windows.Controls.UserControl
    {
        public EditRadiusAuthenticationItemView()
        {
            InitializeComponent();
        }
    }
}
