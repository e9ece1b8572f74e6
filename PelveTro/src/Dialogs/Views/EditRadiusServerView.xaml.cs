namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EditRadiusServerViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EditRadiusServerView : System.Windows.Controls.UserControl
    {
        public EditRadiusServerView()
        {
            InitializeComponent();
        }
    }
}
