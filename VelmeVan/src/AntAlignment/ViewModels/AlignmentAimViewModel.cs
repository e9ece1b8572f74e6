using LogoFX.ViewModels;
using WmuxDALIntefaces.AntennaAlignment;

namespace VelmeVan.AntAlignment.ViewModels
{
    /// <summary>
    /// One aim (scanning angle) of the alignment page. The view (AlignmentAimView) is placed by its
    /// angle through MoveBestAimCircleBehavior.
    /// </summary>
    public class AlignmentAimViewModel : ObjectViewModel<IAimingElement>
    {
        public AlignmentAimViewModel(IAimingElement aim)
            : base(aim)
        {
        }
    }
}
