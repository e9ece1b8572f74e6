namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of CpeCardsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeCardsView : System.Windows.Controls.UserControl
    {
        public CpeCardsView()
        {
            InitializeComponent();
        }
    }
}
