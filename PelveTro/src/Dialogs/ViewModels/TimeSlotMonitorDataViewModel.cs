/*
 * Presents a collection of ITimeSlot models as a single-selection list, wrapping each item in a
 * `TimeSlotViewModel`, which adds nothing to `ObjectViewModel`.
 */
using System.Collections;
using LogoFX.ViewModels;
using WmuxDALIntefaces;

namespace PelveTro.Dialogs.ViewModels
{
    internal class TimeSlotMonitorDataViewModel : SelectorViewModel<object, ITimeSlot>
    {
        public TimeSlotMonitorDataViewModel(IEnumerable models)
            : base(null, models, a => new TimeSlotViewModel(a), SelectionMode.Single)
        {
        }
    }

    public class TimeSlotViewModel : ObjectViewModel<ITimeSlot>
    {
        public TimeSlotViewModel(ITimeSlot timeSlot)
            : base(timeSlot)
        {
        }
    }
}
