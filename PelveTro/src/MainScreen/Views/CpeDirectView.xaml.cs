namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of CpeDirectViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeDirectView : System.Windows.Controls.UserControl
    {
        public CpeDirectView()
        {
            InitializeComponent();
        }
    }
}
