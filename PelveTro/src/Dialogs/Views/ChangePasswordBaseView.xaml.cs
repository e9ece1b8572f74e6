namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChangePasswordBaseViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ChangePasswordBaseView : System.Windows.Controls.UserControl
    {
        public ChangePasswordBaseView()
        {
            InitializeComponent();
        }
    }
}
