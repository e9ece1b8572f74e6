namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ResourcesSelectionGen4ViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ResourcesSelectionGen4View : System.Windows.Controls.UserControl
    {
        public ResourcesSelectionGen4View()
        {
            InitializeComponent();
        }
    }
}