namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ThresholdsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ThresholdsView : System.Windows.Controls.UserControl
    {
        public ThresholdsView()
        {
            InitializeComponent();
        }
    }
}