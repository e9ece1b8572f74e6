namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of PointToPointCentreViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PointToPointCentreView : System.Windows.Controls.UserControl
    {
        public PointToPointCentreView()
        {
            InitializeComponent();
        }
    }
}
