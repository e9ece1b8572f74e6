namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of LinkInfoPtPViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LinkInfoPtPView : System.Windows.Controls.UserControl
    {
        public LinkInfoPtPView()
        {
            InitializeComponent();
        }
    }
}
