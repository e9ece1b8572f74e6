namespace PelveTro.Dialogs.Views.Pages
{
    /// <summary>The view of SectorIdViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SectorIdView : System.Windows.Controls.UserControl
    {
        public SectorIdView()
        {
            InitializeComponent();
        }
    }
}