/*
 * Cloneable, equatable Ethernet port model with index, name, current and desired state and
 * optional properties. The only settable members are DesiredState and CrcErrorsZeroBasedCounter;
 * CrcErrors is read-only.
 */
using System;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEthernetPort : IModel, IClonable<IEthernetPort>, IEquatable<IEthernetPort>
    {
        bool IsEnabled { get; }

        string PortName { get; }

        int PortIndex { get; }

        bool HasProperties { get; }

        GlobalConsts.eLanCurrentStatus CurrentState { get; }

        GlobalConsts.eLanDesiredStatus DesiredState { get; set; }

        IEthernetPortProperties PortProperties { get; }

        int CrcErrors { get; }

        int CrcErrorsZeroBasedCounter { get; set; }
    }
}
