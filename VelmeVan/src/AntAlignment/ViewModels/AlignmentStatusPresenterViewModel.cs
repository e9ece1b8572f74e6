using LogoFX.ViewModels;
using WmuxDALIntefaces.AntennaAlignment;

namespace VelmeVan.AntAlignment.ViewModels
{
    /// <summary>
    /// The step indicator above the alignment pages: the setup step (pre-definition) while the
    /// initial page is shown, then the process state of the alignment element.
    /// </summary>
    public class AlignmentStatusPresenterViewModel : ObjectViewModel
    {
        private bool _isPreDefenitionVisible = true;

        public AlignmentStatusPresenterViewModel(IAntennaAlignmentElement alignmentElement)
        {
            AlignmentElement = alignmentElement;
        }

        public IAntennaAlignmentElement AlignmentElement { get; private set; }

        public bool IsPreDefenitionVisible
        {
            get { return _isPreDefenitionVisible; }
            set
            {
                _isPreDefenitionVisible = value;
                NotifyOfPropertyChange(() => IsPreDefenitionVisible);
            }
        }
    }
}
