namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChannelViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ChannelView : System.Windows.Controls.UserControl
    {
        public ChannelView()
        {
            InitializeComponent();
        }
    }
}
