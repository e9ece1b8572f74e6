/*
 * Builds one view model per priority, adding each to the inherited Queues and to LowQueues, which
 * is created on first use.
 */
using System.Collections.ObjectModel;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class QosBts4QueuesViewModel:QosBtsQueuesViewModel
    {
        public ObservableCollection<QosBts4QueueViewModel> LowQueues { get; private set; }

        public QosBts4QueuesViewModel(IBts device, IQosBtsData qosBtsData): base(device, qosBtsData)
        {}

        #region Overrides of QosBtsQueuesViewModel

        protected override void CreateQueue(IQosPriority priority)
        {
            var queue4 = new QosBts4QueueViewModel(priority.Name, priority.Type);
            Queues.Add(queue4);
            // LowQueues stays null until the first CreateQueue call; the same queue object sits in
            // both collections, so edits show in each.
            if (LowQueues == null)
                LowQueues = new ObservableCollection<QosBts4QueueViewModel>();
            LowQueues.Add(queue4);
        }

        #endregion
    }
}
