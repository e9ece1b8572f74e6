namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of AdditionalBandsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class AdditionalBandsView : System.Windows.Controls.UserControl
    {
        public AdditionalBandsView()
        {
            InitializeComponent();
        }
    }
}
