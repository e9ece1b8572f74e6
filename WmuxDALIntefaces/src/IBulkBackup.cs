/*
 * A multi-window item with events that exposes a software upgrade provider.
 */
namespace WmuxDALIntefaces
{
    public interface IBulkBackup : Interfaces.IMultiWindowItemWithEvents, IMultiWindowItem
    {
        ISoftwareUpgradeProvider Provider { get; }        
    }
}
