namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of QosBts4QueuesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class QosBts4QueuesView : System.Windows.Controls.UserControl
    {
        public QosBts4QueuesView()
        {
            InitializeComponent();
        }
    }
}