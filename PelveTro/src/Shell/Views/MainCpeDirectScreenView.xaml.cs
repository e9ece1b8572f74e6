namespace PelveTro.Shell.Views
{
    /// <summary>The view of MainCpeDirectScreenViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MainCpeDirectScreenView : System.Windows.Controls.UserControl
    {
        public MainCpeDirectScreenView()
        {
            InitializeComponent();
        }
    }
}
