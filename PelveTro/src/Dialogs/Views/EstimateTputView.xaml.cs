namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of EstimateTputViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EstimateTputView : System.Windows.Controls.UserControl
    {
        public EstimateTputView()
        {
            InitializeComponent();
        }
    }
}
