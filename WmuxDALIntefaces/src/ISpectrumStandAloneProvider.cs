/*
 * Returns a spectrum view window for a given WindowKey, and exposes the chart service and the
 * external spectrum data provider as read-only properties.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.SpectrumView;

namespace WmuxDALIntefaces
{
    public interface ISpectrumStandAloneProvider
    {
        IMultiWindowItem GetSpectrumViewWindow(WindowKey key);
        IChartService ChartService { get;  }
        ISpectrumExternalDataProvider SpectrumExternalDataProvider { get;  }
    }
}
