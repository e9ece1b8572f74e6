namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of MainScreenStatusBarViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MainScreenStatusBarView : System.Windows.Controls.UserControl
    {
        public MainScreenStatusBarView()
        {
            InitializeComponent();
        }
    }
}
