namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SpeedTestViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SpeedTestView : System.Windows.Controls.UserControl
    {
        public SpeedTestView()
        {
            InitializeComponent();
        }
    }
}