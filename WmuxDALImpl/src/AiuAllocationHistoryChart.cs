/*
 * A single history point: the allocation and traffic pair plus an integer Time, whose internal
 * setter stores changes without raising notifications.
 */
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class AiuAllocationHistoryChart : AiuAllocationData, IAiuAllocationHistoryChart
    {
        private int _time = 0;

        public int Time
        {
            get
            {
                return _time;
            }
            internal set
            {
                if (_time == value)
                {
                    return;
                }
                _time = value;
            }
        }
    }
}
