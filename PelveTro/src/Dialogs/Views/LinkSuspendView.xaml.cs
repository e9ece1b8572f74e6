namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of LinkSuspendViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LinkSuspendView : System.Windows.Controls.UserControl
    {
        public LinkSuspendView()
        {
            InitializeComponent();
        }
    }
}
