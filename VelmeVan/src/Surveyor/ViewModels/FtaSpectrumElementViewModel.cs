using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace VelmeVan.Surveyor.ViewModels
{
    /// <summary>
    /// The spectrum data of the surveyed unit (antenna A and B), the model of the survey page's
    /// spectrum chart.
    /// </summary>
    public class FtaSpectrumElementViewModel : ObjectViewModel<ISpectrumElement>
    {
        public FtaSpectrumElementViewModel(ISpectrumElement spectrumElement)
            : base(spectrumElement)
        {
        }
    }
}
