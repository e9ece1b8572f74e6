namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChannelHrViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ChannelHrView : System.Windows.Controls.UserControl
    {
        public ChannelHrView()
        {
            InitializeComponent();
        }
    }
}
