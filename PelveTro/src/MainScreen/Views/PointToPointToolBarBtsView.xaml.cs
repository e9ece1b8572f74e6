namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of PointToPointToolBarBtsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PointToPointToolBarBtsView : System.Windows.Controls.UserControl
    {
        public PointToPointToolBarBtsView()
        {
            InitializeComponent();
        }
    }
}
