/*
 * Residential variant of the category view model, built without a shared page data helper.
 */
namespace PelveTro.Dialogs.ViewModels.ServiceCategory
{
    using WmuxDALIntefaces;
    
    public class ResidentialCategoryViewModel : CategoryViewModel
    {
        #region Public

        public ResidentialCategoryViewModel(IServiceCategory category)
            : base(category)
        {
        }

        #endregion Public
    }
}
