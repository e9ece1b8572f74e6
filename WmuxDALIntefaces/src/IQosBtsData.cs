/*
 * Declares a cloneable QoS model with a VoIP flag, a mode and a read-only IList property of
 * priority entries.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IQosBtsData : IModel, INotifyPropertyChanged, IHaveId<int>, IClonable<IQosBtsData>
    {
        bool IsVoIpEnabled { get; set; }
        GlobalConsts.eQoSMode Mode { get; set; }
        IList<IQosPriority> PrioritiesData { get; }
    }
}
