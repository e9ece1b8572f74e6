using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.SpectrumView;
using WmuxSpectrum.ViewModels;

namespace WmuxSpectrum
{
    /// <summary>
    /// The spectrum tool's entry point: 004 loads this assembly by name and creates the first type
    /// that implements ISpectrumStandAloneProvider.
    /// </summary>
    public class SpectrumStandAloneProvider : ISpectrumStandAloneProvider
    {
        private IChartService _chartService;

        /// <summary>A new window for the current data layer's devices.</summary>
        public IMultiWindowItem GetSpectrumViewWindow(WindowKey key)
        {
            return new SpectrumWindowViewModel(key);
        }

        /// <summary>One zoom and scroll service that every chart of the tool shares.</summary>
        public IChartService ChartService
        {
            get { return _chartService ?? (_chartService = new ChartService()); }
        }

        /// <summary>The current session's provider, for tools that scan without the window.</summary>
        public ISpectrumExternalDataProvider SpectrumExternalDataProvider
        {
            get { return SpectrumDataFactory.GetSpectrumDataProvider(); }
        }
    }
}
