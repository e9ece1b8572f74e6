/*
 * Queue view model for the eight-queue BTS QoS page.
 */
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    public class QosBts8QueueViewModel : QosBtsQueueViewModel
    {
        public QosBts8QueueViewModel(string name, GlobalConsts.eQoSQueues type)
            : base(name, type) { }
    }
}
