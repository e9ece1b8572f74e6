/*
 * 2K port that extends IEthernetPort with a settable failure action state and the list of
 * available failure modes.
 */
using System;
using System.Collections.Generic;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEthernetPort2K : IEthernetPort, IEquatable<IEthernetPort2K>
    {
        GlobalConsts.eLanFAStatus FailureActionState { get; set; }

        IList<string> AvailableFailureModes { get; }
    }
}
