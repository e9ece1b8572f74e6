namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of IGMPViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class IGMPView : System.Windows.Controls.UserControl
    {
        public IGMPView()
        {
            InitializeComponent();
        }
    }
}
