/*
 * Subclass that passes name and queue type to the base view model and adds nothing.
 */
using WmuxCommonCS;

namespace PelveTro.Dialogs.ViewModels
{
    public class QosBts4QueueViewModel : QosBtsQueueViewModel
    {
        public QosBts4QueueViewModel(string name, GlobalConsts.eQoSQueues type) : base(name, type)
        {
        }
    }
}
