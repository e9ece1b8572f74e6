namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CpeQosQueuesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeQosQueuesView : System.Windows.Controls.UserControl
    {
        public CpeQosQueuesView()
        {
            InitializeComponent();
        }
    }
}
