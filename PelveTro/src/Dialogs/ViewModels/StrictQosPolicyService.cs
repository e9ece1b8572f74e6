using System;
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    /// <summary>
    /// Shared by the strict-QoS queues of one direction: a queue that changes its strict flag raises
    /// StrictQosQueueUpdated through it, and every queue of that direction re-evaluates its own state.
    /// </summary>
    public class StrictQosPolicyService
    {
        public event EventHandler StrictQosQueueUpdated;

        public void OnStrictQosQueueUpdated(object sender, EventArgs e)
        {
            var handler = StrictQosQueueUpdated;
            if (handler != null)
                handler(sender, e);
        }

        /// <summary>
        /// The queue a name stands for: the device's queue captions (RT, NRT, Controlled, Best effort)
        /// in their order, or an enum name.
        /// </summary>
        public QosQueuesNames InitialQueueEnum(string queueName)
        {
            if (queueName == GlobalResource.qosRT) return QosQueuesNames.RT;
            if (queueName == GlobalResource.qosNRT) return QosQueuesNames.NRT;
            if (queueName == GlobalResource.qosControlled) return QosQueuesNames.Controlled;
            if (queueName == GlobalResource.qosBestEffort) return QosQueuesNames.BestEffort;
            QosQueuesNames parsed;
            return Enum.TryParse(queueName, true, out parsed) ? parsed : QosQueuesNames.BestEffort;
        }
    }
}
