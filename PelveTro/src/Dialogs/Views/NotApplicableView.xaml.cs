namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of NotApplicableViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class NotApplicableView : System.Windows.Controls.UserControl
    {
        public NotApplicableView()
        {
            InitializeComponent();
        }
    }
}
