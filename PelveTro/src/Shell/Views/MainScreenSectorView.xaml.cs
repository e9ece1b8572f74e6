namespace PelveTro.Shell.Views
{
    /// <summary>The view of MainScreenSectorViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MainScreenSectorView : System.Windows.Controls.UserControl
    {
        public MainScreenSectorView()
        {
            InitializeComponent();
        }
    }
}
