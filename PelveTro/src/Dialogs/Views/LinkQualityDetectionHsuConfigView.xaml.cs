namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of LinkQualityDetectionHsuConfigViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LinkQualityDetectionHsuConfigView : System.Windows.Controls.UserControl
    {
        public LinkQualityDetectionHsuConfigView()
        {
            InitializeComponent();
        }
    }
}
