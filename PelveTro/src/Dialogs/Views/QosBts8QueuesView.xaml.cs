namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of QosBts8QueuesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class QosBts8QueuesView : System.Windows.Controls.UserControl
    {
        public QosBts8QueuesView()
        {
            InitializeComponent();
        }
    }
}