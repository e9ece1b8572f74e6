/*
 * Sector allocation view model chosen for sectors that report Gen4 support; it passes the sector
 * straight to its base.
 */
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.MainScreen.ViewModels
{
    public class SectorAllocationResourcesViewModel : SectorAllocationViewModel
    {
        public SectorAllocationResourcesViewModel(IBtsSector bts):base(bts)
        {
            
        }
    }
}
