namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of RadiusViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RadiusView : System.Windows.Controls.UserControl
    {
        public RadiusView()
        {
            InitializeComponent();
        }
    }
}