/*
 * Presents bands as a selector in which each band model is wrapped in a BandViewModel built with
 * the same change-band parameters, and mirrors the parameters' ShowFrequency flag.
 */
namespace PelveTro.Dialogs.ViewModels
{
    using System.Collections;
    using System.Linq.Expressions;

    using WmuxDALIntefaces;

    using LogoFX.ViewModels;

    internal class BandMonitorDataViewModel : SelectorViewModel<object, IBand>
    {
        #region ShowFrequency

        private bool _showFrequency;

        /// <summary>
        /// Get or set whether the band frequency is shown
        /// </summary>
        public bool ShowFrequency
        {
            get
            {
                return _showFrequency;
            }
            set
            {
                _showFrequency = value;
                OnPropertyChanged(() => ShowFrequency);
            }
        }

        #endregion

        /// <summary>
        /// ShowFrequency is copied once at construction, and the same flag is also copied into each
        /// BandViewModel.
        /// </summary>
        public BandMonitorDataViewModel(IEnumerable models, InitialChangeBandViewModelParams changeBandParams)
            : base(null, models, (a) => new BandViewModel(a, changeBandParams), (SelectionMode)8)
        {
            ShowFrequency = changeBandParams.ShowFrequency;
        }
    }

}
