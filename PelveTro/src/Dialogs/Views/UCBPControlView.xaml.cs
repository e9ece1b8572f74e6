namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of UCBPControlViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class UCBPControlView : System.Windows.Controls.UserControl
    {
        public UCBPControlView()
        {
            InitializeComponent();
        }
    }
}