namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of GpsDataViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class GpsDataView : System.Windows.Controls.UserControl
    {
        public GpsDataView()
        {
            InitializeComponent();
        }
    }
}
