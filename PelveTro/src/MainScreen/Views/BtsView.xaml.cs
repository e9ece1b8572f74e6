namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of BtsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BtsView : System.Windows.Controls.UserControl
    {
        public BtsView()
        {
            InitializeComponent();
        }
    }
}
