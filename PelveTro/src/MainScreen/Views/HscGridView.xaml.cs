namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of HscGridViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class HscGridView : System.Windows.Controls.UserControl
    {
        public HscGridView()
        {
            InitializeComponent();
        }
    }
}
