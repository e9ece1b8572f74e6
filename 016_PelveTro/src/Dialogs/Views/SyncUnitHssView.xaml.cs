namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of SyncUnitHssViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class SyncUnitHssView : System.Windows.Controls.UserControl
    {
        public SyncUnitHssView()
        {
            InitializeComponent();
        }
    }
}