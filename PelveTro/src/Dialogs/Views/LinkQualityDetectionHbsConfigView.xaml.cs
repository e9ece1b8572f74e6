namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of LinkQualityDetectionHbsConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LinkQualityDetectionHbsConfigView : System.Windows.Controls.UserControl
    {
        public LinkQualityDetectionHbsConfigView()
        {
            InitializeComponent();
        }
    }
}
