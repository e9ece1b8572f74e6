// Written for the build (no file of the project held them): the small holders that CWebUpdates
// uses: CCfuData (a site's up time and accumulated unavailable seconds, read by SNMP before each
// updates query), CArgument (what the background check gets) and CResult (what it gives back).
namespace BraveRo
{
    internal class CCfuData
    {
        public CCfuData()
        {
            SysUpTime = string.Empty;
            AccumulatedUAS = string.Empty;
        }

        /// <summary>Set once the site's answer (or its time-out) has come.</summary>
        public bool Initialized { get; set; }

        /// <summary>The site's up time in whole seconds.</summary>
        public string SysUpTime { get; private set; }

        public string AccumulatedUAS { get; set; }

        /// <summary>Takes sysUpTime as SNMP gives it (time ticks, hundredths of a second).</summary>
        public void SetSystemUpTime(uint p_timeTicks)
        {
            SysUpTime = (p_timeTicks / 100).ToString();
        }
    }

    internal class CArgument
    {
        public CArgument(string p_address, bool p_firstTime)
        {
            Address = p_address;
            FirstTime = p_firstTime;
        }

        public string Address { get; private set; }
        public bool FirstTime { get; private set; }
    }

    internal class CResult
    {
        public CResult(bool p_result, CArgument p_argument)
        {
            Result = p_result;
            Argument = p_argument;
        }

        /// <summary>The updates page answered.</summary>
        public bool Result { get; private set; }
        public CArgument Argument { get; private set; }
    }
}
