/*
 * Closable multi-window item that gives access to its restore provider.
 */
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALIntefaces.Interfaces.SwuAPI
{
    public interface IRestoreStandalone : IMultiWindowItemWithEvents
    {
        IRestoreProvider Provider { get; }
    }
}
