namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TimeSlotsSelectionViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TimeSlotsSelectionView : System.Windows.Controls.UserControl
    {
        public TimeSlotsSelectionView()
        {
            InitializeComponent();
        }
    }
}