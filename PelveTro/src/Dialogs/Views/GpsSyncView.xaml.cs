namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of GpsSyncViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class GpsSyncView : System.Windows.Controls.UserControl
    {
        public GpsSyncView()
        {
            InitializeComponent();
        }
    }
}
