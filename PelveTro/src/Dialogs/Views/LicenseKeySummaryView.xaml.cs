namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of LicenseKeySummaryViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LicenseKeySummaryView : System.Windows.Controls.UserControl
    {
        public LicenseKeySummaryView()
        {
            InitializeComponent();
        }
    }
}
