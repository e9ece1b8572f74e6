namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of BeRatioViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class BeRatioView : System.Windows.Controls.UserControl
    {
        public BeRatioView()
        {
            InitializeComponent();
        }
    }
}
