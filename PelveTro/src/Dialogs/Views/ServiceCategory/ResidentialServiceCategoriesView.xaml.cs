namespace PelveTro.Dialogs.Views.ServiceCategory
{
    /// <summary>The view of ResidentialServiceCategoriesViewModel, found by the ViewModel-to-View naming convention.</summary>
    public partial class ResidentialServiceCategoriesView : System.Windows.Controls.UserControl
    {
        public ResidentialServiceCategoriesView()
        {
            InitializeComponent();
        }
    }
}