namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of RestrictionTableViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class RestrictionTableView : System.Windows.Controls.UserControl
    {
        public RestrictionTableView()
        {
            InitializeComponent();
        }
    }
}
