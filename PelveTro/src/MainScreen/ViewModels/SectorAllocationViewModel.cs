/*
 * Abstract base for sector view models, holding an IBtsSector as the model.
 */
using System.Linq.Expressions;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public abstract class SectorAllocationViewModel : LogoFX.ViewModels.ObjectViewModel<IBtsSector>
    {
        protected SectorAllocationViewModel(IBtsSector bts)
            : base(bts)
        {
        }
    }
}
