namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RestoreToDefaultsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RestoreToDefaultsView : System.Windows.Controls.UserControl
    {
        public RestoreToDefaultsView()
        {
            InitializeComponent();
        }
    }
}