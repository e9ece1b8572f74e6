namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of PrefaceViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PrefaceView : System.Windows.Controls.UserControl
    {
        public PrefaceView()
        {
            InitializeComponent();
        }
    }
}
