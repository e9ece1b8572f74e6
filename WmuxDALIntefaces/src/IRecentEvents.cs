/*
 * Exposes the raw trap list and a map from integer keys to interface names.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IRecentEvents
    {
        List<STrap> TrapTable { get; }
        Dictionary<int, string> InterfaceTable { get; }
    }
}
