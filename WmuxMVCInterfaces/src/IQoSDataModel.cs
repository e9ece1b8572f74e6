/*
 * Read-only QoS model exposing int arrays keyed by data kind, a mode and a maximum weight. It
 * raises QoSDataUpdated with empty arguments, so listeners reread these properties.
 */
namespace WmuxMVCInterfaces
{
    using System.Collections.Generic;
    using GlobalConsts = WmuxCommonCS.GlobalConsts;

    public interface IQoSDataModel
    {
        event QoSDataUpdatedEventHandler QoSDataUpdated;
        Dictionary<GlobalConsts.eQoSDataArrays, int[]> QoSData { get;}
        GlobalConsts.eQoSMode Mode { get; }
        int MaxRtWeight { get; }
    }

}
