namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of InterferenceCancellationViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class InterferenceCancellationView : System.Windows.Controls.UserControl
    {
        public InterferenceCancellationView()
        {
            InitializeComponent();
        }
    }
}
