using System.Collections.Concurrent;
using WmuxDALIntefaces.DebugTools;

namespace WmuxDALImpl.Helpers
{
    /// <summary>
    /// The HSU simulator's change counters: when a unit's answer is too short to carry its change
    /// counter (BtsSnmpParseHelper), the simulator advances a counter of its own for that unit.
    /// </summary>
    internal static class DebugHsuMultiplierExtensions
    {
        private static readonly ConcurrentDictionary<int, int> ChangeCounters = new ConcurrentDictionary<int, int>();

        /// <summary>Advances and returns the change counter of the unit at the given index.</summary>
        public static int IncreaseCpeChangeCounter(this IDebugHsuMultiplier multiplier, int index)
        {
            return ChangeCounters.AddOrUpdate(index, 1, (key, counter) => counter + 1);
        }
    }
}
