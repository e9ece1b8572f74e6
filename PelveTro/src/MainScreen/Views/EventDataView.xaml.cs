namespace PelveTro.MainScreen.Views
{
    /// <summary>The view of EventDataViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class EventDataView : System.Windows.Controls.UserControl
    {
        public EventDataView()
        {
            InitializeComponent();
        }
    }
}
