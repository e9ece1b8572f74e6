/*
 * Residential variant of the service categories view model, passing an optional parent to the
 * base.
 */
namespace PelveTro.Dialogs.ViewModels.ServiceCategory
{
    public class ResidentialServiceCategoriesViewModel : ServiceCategoriesViewModel
    {
        #region Public

        public ResidentialServiceCategoriesViewModel(object parent = null)
            : base(parent)
        {
        }

        #endregion Public
    }
}
