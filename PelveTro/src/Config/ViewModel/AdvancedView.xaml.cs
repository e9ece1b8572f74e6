namespace PelveTro.Config.ViewModel
{
    /// <summary>The view of AdvancedViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class AdvancedView : System.Windows.Controls.UserControl
    {
        public AdvancedView()
        {
            InitializeComponent();
        }
    }
}
