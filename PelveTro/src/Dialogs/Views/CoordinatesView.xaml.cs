namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CoordinatesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CoordinatesView : System.Windows.Controls.UserControl
    {
        public CoordinatesView()
        {
            InitializeComponent();
        }
    }
}
