/*
 * Exposes the same connection table two ways: as IPortConnections entries and as a raw byte array.
 */
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IHsuConnectionTable : IModel, INotifyPropertyChanged, IHaveId<int>
    {
        List<IPortConnections> PortConnections { get; }
        byte[] HsuConnectionsBytes { get; }
    }

}
