/*
 * Exposes read-only uplink and downlink rates as ints, keyed by an int Id.
 */
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IInfoRate : IModel, INotifyPropertyChanged, IHaveId<int>
    {
        int UlRate { get; }
        int DlRate { get; }
    }

}
