namespace PelveTro.Dialogs.Views.ServiceCategory
{
    /// <summary>The view of ServiceCategoriesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ServiceCategoriesView : System.Windows.Controls.UserControl
    {
        public ServiceCategoriesView()
        {
            InitializeComponent();
        }
    }
}