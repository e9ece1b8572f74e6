namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of PtpCoordinatesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class PtpCoordinatesView : System.Windows.Controls.UserControl
    {
        public PtpCoordinatesView()
        {
            InitializeComponent();
        }
    }
}
