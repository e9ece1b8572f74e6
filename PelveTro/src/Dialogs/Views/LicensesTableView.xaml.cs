namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of LicensesTableViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class LicensesTableView : System.Windows.Controls.UserControl
    {
        public LicensesTableView()
        {
            InitializeComponent();
        }
    }
}
