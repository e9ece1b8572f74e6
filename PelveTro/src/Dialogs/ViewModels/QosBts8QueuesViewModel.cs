/*
 * Builds the eight-queue BTS QoS page, splitting the queues into two observable groups for
 * display. Each queue created by the base class also lands in either LowQueues or HighQueues.
 */
using System.Collections.ObjectModel;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class QosBts8QueuesViewModel : QosBtsQueuesViewModel
    {
        public QosBts8QueuesViewModel(IBts device, IQosBtsData qosBtsData)
            : base(device, qosBtsData) { }

        #region Properties

        public ObservableCollection<QosBts8QueueViewModel> LowQueues { get; private set; }

        public ObservableCollection<QosBts8QueueViewModel> HighQueues { get; private set; }

        #endregion

        #region Source pattern

        /// <summary>
        /// Every queue goes into Queues and into exactly one group; each group is created on its
        /// first queue, so it stays null when no queue of that kind exists.
        /// </summary>
        protected override void CreateQueue(IQosPriority priority)
        {
            var queue = new QosBts8QueueViewModel(priority.Name, priority.Type);

            Queues.Add(queue);
            if (IsLowQueue(priority.Type))
            {
                if (LowQueues == null) LowQueues = new ObservableCollection<QosBts8QueueViewModel>();
	            LowQueues.Add(queue);
            }
            else
            {
				if (HighQueues == null) HighQueues = new ObservableCollection<QosBts8QueueViewModel>();
	            HighQueues.Add(queue);
			}
            }

        #endregion

        #region Private members

        /// <summary>
        /// Only these four queue types are low; every other type goes to HighQueues.
        /// </summary>
        private bool IsLowQueue(GlobalConsts.eQoSQueues type)
        {
            if (type == GlobalConsts.eQoSQueues.PRIORITY_HQNM ||
                type == GlobalConsts.eQoSQueues.PRIORITY_HQCS ||
                type == GlobalConsts.eQoSQueues.PRIORITY_LQ ||
                type == GlobalConsts.eQoSQueues.PRIORITY_ABE)
            {
                return true;
            }
            return false;
        }

        #endregion
    }
}
