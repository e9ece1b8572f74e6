/*
 * A multi-window item with events that also exposes its ISoftwareUpgradeProvider.
 */
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface ISwuMainWindow : IMultiWindowItemWithEvents
    {
        ISoftwareUpgradeProvider Provider { get; }
    }
}
