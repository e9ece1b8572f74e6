namespace PelveTro.Dialogs.Views.Pages
{
    /// <summary>The view of EditSysLogDialogViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EditSysLogDialogView : System.Windows.Controls.UserControl
    {
        public EditSysLogDialogView()
        {
            InitializeComponent();
        }
    }
}