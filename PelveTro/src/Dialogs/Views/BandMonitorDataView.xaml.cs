namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of BandMonitorDataViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BandMonitorDataView : System.Windows.Controls.UserControl
    {
        public BandMonitorDataView()
        {
            InitializeComponent();
        }
    }
}
