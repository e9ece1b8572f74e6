namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of PointToPointToolBarCpeViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PointToPointToolBarCpeView : System.Windows.Controls.UserControl
    {
        public PointToPointToolBarCpeView()
        {
            InitializeComponent();
        }
    }
}
