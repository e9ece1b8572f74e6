/*
 * Describes one port: its name, its index, a read-only connection value, a settable list of
 * connection flags and a read-only whole-connections list. Clone returns another IPortConnections.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IPortConnections
    {
        #region Properties

        string Name { get; }
        int Index { get; }
        int ReadOnlyConnection { get; }
        IList<bool> Connections { get; set; }
        IList<bool> WholeConnections { get; }
        #endregion Properties

        #region Methods

        IPortConnections Clone();

        #endregion Methods
    }
}
