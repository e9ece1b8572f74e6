namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of TimeSlotsSelectionDbaViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class TimeSlotsSelectionDbaView : System.Windows.Controls.UserControl
    {
        public TimeSlotsSelectionDbaView()
        {
            InitializeComponent();
        }
    }
}