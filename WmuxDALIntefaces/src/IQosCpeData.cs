using System;
using System.Collections.Generic;
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Interface for QosCpeData class
    /// </summary>
    public interface IQosCpeData : IModel, IClonable<IQosCpeData>
    {
        /// <summary>
        /// Read-write members of this contract are VoIpState and Mode; the rate limits, queue
        /// weight cap and queue lists are get-only and are exposed to callers as state.
        /// </summary>
        bool VoIpState { get; set; }
        int MaximumRtQueueWeight { get; }
        double GeneralUpMir { get; }
        double GeneralDownMir { get; }
        GlobalConsts.eAdminState Mode { get; set; }
        /// <summary>
        /// Uplink and downlink queues are separate lists of IQosMpData, so a queue type can carry
        /// different settings in each direction.
        /// </summary>
        List<IQosMpData> QosUpData { get; }
        List<IQosMpData> QosDownData { get; }
    }

    /// <summary>
    /// Interface for QosMpData class
    /// </summary>
    public interface IQosMpData : IModel, IEquatable<IQosMpData>, IClonable<IQosMpData>
    {
        /// <summary>
        /// QueueType is get-only and identifies the queue, while name, weight, MIR, strict bit and
        /// TTL stay editable on the same entry.
        /// </summary>
        GlobalConsts.eQoSQueues QueueType { get; }
        int Id { get; }
        bool IsEnabled { get; }
        string QueueName { get; set; }

        /// <summary>
        /// Weight property
        /// </summary>
        int Weight { get; set; }

        /// <summary>
        /// MIR property
        /// </summary>
        double Mir { get; set; }

        /// <summary>
        /// is strict bit property
        /// </summary>
        bool IsStrict { get; set; }

        /// <summary>
        /// Time-To-Live property
        /// </summary>
        int Ttl { get; set; }

    }
}
