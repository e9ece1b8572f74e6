namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of InventoryViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class InventoryView : System.Windows.Controls.UserControl
    {
        public InventoryView()
        {
            InitializeComponent();
        }
    }
}
