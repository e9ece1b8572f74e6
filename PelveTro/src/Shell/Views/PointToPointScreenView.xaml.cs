namespace PelveTro.Shell.Views
{
    /// <summary>The view of PointToPointScreenViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PointToPointScreenView : System.Windows.Controls.UserControl
    {
        public PointToPointScreenView()
        {
            InitializeComponent();
        }
    }
}
