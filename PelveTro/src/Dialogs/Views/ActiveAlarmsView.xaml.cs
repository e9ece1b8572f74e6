namespace PelveTro.Dialogs.Views
{
    /// <summary>The window of ActiveAlarmsViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ActiveAlarmsView : System.Windows.Window
    {
        public ActiveAlarmsView()
        {
            InitializeComponent();
        }
    }
}
