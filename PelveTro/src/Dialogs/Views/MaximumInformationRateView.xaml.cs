namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of MaximumInformationRateViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class MaximumInformationRateView : System.Windows.Controls.UserControl
    {
        public MaximumInformationRateView()
        {
            InitializeComponent();
        }
    }
}
