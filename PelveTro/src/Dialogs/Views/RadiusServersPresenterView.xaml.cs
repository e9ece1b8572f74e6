namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RadiusServersPresenterViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RadiusServersPresenterView : System.Windows.Controls.UserControl
    {
        public RadiusServersPresenterView()
        {
            InitializeComponent();
        }
    }
}