namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of ChangeBandViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ChangeBandView : System.Windows.Controls.UserControl
    {
        public ChangeBandView()
        {
            InitializeComponent();
        }
    }
}
