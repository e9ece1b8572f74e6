namespace PelveTro.Dialogs.Views
{
    /// <summary>The view of CpeQosQueuesSrvCategoriesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class CpeQosQueuesSrvCategoriesView : System.Windows.Controls.UserControl
    {
        public CpeQosQueuesSrvCategoriesView()
        {
            InitializeComponent();
        }
    }
}
