/*
 * Presents sector details for a direct CPE sector, giving the view localized identification
 * labels. HelpID is the full name of the runtime type, so each subclass reports its own key.
 */
using LogoFX.ViewModels;
using System.Linq.Expressions;
using WmuxDALIntefaces;
using WmuxCommonCS;


namespace PelveTro.MainScreen.ViewModels
{
    public class SectorInfoCpeDirectViewModel : ObjectViewModel<ICpeDirectSector>
    {
        public SectorInfoCpeDirectViewModel(ICpeDirectSector device)
            : base(device)
        {
        }

        public string IdentificationTitle
        {
            get { return GlobalResource.genTxtSectorId; }
        }

        public string IdentificationTitleName
        {
            get { return GlobalResource.SectorTxt + ":"; }
        }

        public string HelpID
        {
            get { return GetType().ToString(); }
        }
    }
}
