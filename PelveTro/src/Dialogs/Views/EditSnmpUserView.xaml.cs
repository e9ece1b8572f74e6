namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EditSnmpUserViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EditSnmpUserView : System.Windows.Controls.UserControl
    {
        public EditSnmpUserView()
        {
            InitializeComponent();
        }
    }
}
