namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of FinishViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class FinishView : System.Windows.Controls.UserControl
    {
        public FinishView()
        {
            InitializeComponent();
        }
    }
}
