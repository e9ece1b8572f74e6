/*
 * Wraps a channel width value with its ACS state, index, display names and per-channel admin
 * state. The constructor takes the plain name from the number and a band name for widths 5, 10 and
 * 20. InitChannelsAdminStateData parses a string of '0'/'1' flags into two sorted lists, one keyed
 * by channel position and one by frequency, and uses the frequency list to compute the
 * occupied-bandwidth range text. BuildOccupiedBwRangeForHR sets that range from given limits
 * instead. The 2000 subclass adds a conflict state, and IfContainsCbw searches a collection by
 * width value.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// This class wraps numeric CBW. it needs to wrap a numeric value
    /// to another one without loosing original numeric representation
    /// </summary>
    public abstract class CCBWItemWrapper
    {
        private GlobalConsts.eCBWACSStates m_state;
        private string m_brsName;
        private string m_name;
        /// <summary>
        /// Keyed by 1-based position in the flag string; the Freq list below holds the same flags
        /// keyed by frequency.
        /// </summary>
        private SortedList<int, bool> m_channelsAdminStateList;
        private SortedList<int, bool> m_channelsAdminStateFreqList;
        private int m_cbwIndex;

        public const string DISPLAY_MEMBER_BRS = "CBWBRSName";
        public const string DISPLAY_MEMBER = "CBWName";
        public const string VALUE_MEMBER = "CBWValue";

        private int m_value = -1;
        public int CBWValue
        {
            get { return m_value; }
            set { m_value = value; }
        }

        public GlobalConsts.eCBWACSStates CBWState
        {
            get { return m_state; }
            set { m_state = value; }
        }

        public String CBWBRSName
        {
            get { return m_brsName; }
        }

        public String CBWName
        {
            get { return m_name; }
        }

        public SortedList<int, bool> ChannelsAdminStateList
        {
            get
            {
                return m_channelsAdminStateList;
            }
        }

        public SortedList<int, bool> ChannelsAdminStateFreqList
        {
            get
            {
                return m_channelsAdminStateFreqList;
            }
        }

        public int CbwIndex
        {
            get { return m_cbwIndex; }
        }

        private string m_occupiedBwRange;
        private void BuildOccupiedBwRange()
        {
            // Lowest and highest enabled frequencies; if no channel is enabled, First throws, and
            // the caller logs it and keeps the previous range text.
            int min = m_channelsAdminStateFreqList.First(freq => freq.Value == true).Key;
            int max = m_channelsAdminStateFreqList.Last(freq => freq.Value == true).Key;

            // Width 5 needs a fourth decimal because half of it is 2.5, which after dividing by
            // 1000 reaches the fourth place (0.0025).
            string format = "{0:0.000}";
            if (CBWValue == 5)
            {
                format = "{0:0.0000}";
            }
            // The range extends half a width past the outermost enabled channels and is divided by
            // 1000, e.g. enabled 2505 and 2510 at width 10 give "2.500-2.515".
            string minFreq = String.Format(format, (min - (double)CBWValue / 2) / 1000);
            string maxFreq = String.Format(format, (max + (double)CBWValue / 2) / 1000);

            m_occupiedBwRange = minFreq + "-" + maxFreq;
        }

        /// <summary>
        /// Same calculation as BuildOccupiedBwRange, but with limits supplied by the caller, so the
        /// channel lists are not needed.
        /// </summary>
        public void BuildOccupiedBwRangeForHR(int min, int max)
        {
            string format = "{0:0.000}";
            if (CBWValue == 5)
            {
                format = "{0:0.0000}";
            }
            string minFreq = String.Format(format, (min - (double)CBWValue / 2) / 1000);
            string maxFreq = String.Format(format, (max + (double)CBWValue / 2) / 1000);

            m_occupiedBwRange = minFreq + "-" + maxFreq;
        }

        public String OccupiedBwRange
        {
            get { return m_occupiedBwRange; }
        }

        public CCBWItemWrapper(int p_value, GlobalConsts.eCBWACSStates p_state, int p_index)
        {
            try
            {
                m_value = p_value;
                m_state = p_state;
                m_cbwIndex = p_index;
                // The plain name is the number as text, while the band name comes from GetBRSName.
                m_name = p_value.ToString();
                m_brsName = GetBRSName(p_value);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        private string GetBRSName(int p_value)
        {
            String brsBandName = "20";
            try
            {
                // Widths 5, 10 and 20 map to the single, double and quad band names; any other
                // value, zero or negative included, gives "20".
                if (p_value > 0)
                    switch (p_value.ToString())
                    {
                        case "5":
                            brsBandName = GlobalConsts.SINGLE_BAND;
                            break;
                        case "10":
                            brsBandName = GlobalConsts.DOUBLE_BAND;
                            break;
                        case "20":
                            brsBandName = GlobalConsts.QUAD_BAND;
                            break;
                        default:
                            brsBandName = "20";
                            break;
                    }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            return brsBandName;
        }

        /// <summary>
        /// Build list of available channels and full rate channels
        /// </summary>
        /// <param name="p_channelsAdminState">Available channels bitmask</param>
        /// <param name="p_minFreq">Minimal allowed frequency</param>
        /// <param name="p_freqResolution">Frequency step</param>
        private void BuildChannelsAdminStateList(String p_channelsAdminState, int p_minFreq, int p_freqResolution)
        {
            try
            {
                // An empty string leaves both lists and the range as they were (null if never
                // built); a null string throws here and is logged.
                if (!p_channelsAdminState.Equals(String.Empty))
                {
                    if (m_channelsAdminStateList == null)
                        m_channelsAdminStateList = new SortedList<int, bool>(p_channelsAdminState.Length);
                    else
                        m_channelsAdminStateList.Clear();

                    if (m_channelsAdminStateFreqList == null)
                        m_channelsAdminStateFreqList = new SortedList<int, bool>(p_channelsAdminState.Length);
                    else
                        m_channelsAdminStateFreqList.Clear();

                    IEnumerator<char> stateEnumerator = p_channelsAdminState.GetEnumerator();

                    int i = 0;
                    int frequency = p_minFreq;
                    // Example: "0110" with minimum 2500 and step 5 gives positions 1 to 4 at
                    // frequencies 2500, 2505, 2510 and 2515, with positions 2 and 3 (2505 and
                    // 2510) true.
                    while (stateEnumerator.MoveNext())
                    {
                        // Every character advances the position and the frequency, but a character
                        // other than '0' or '1' adds no entry.
                        i++;

                        if (stateEnumerator.Current.ToString().Equals("1"))
                        {
                            m_channelsAdminStateList.Add(i, true);
                            // A zero step repeats the frequency, so the second Add of that key
                            // throws and is logged with the lists partly filled.
                            m_channelsAdminStateFreqList.Add(frequency, true);
                        }
                        else if (stateEnumerator.Current.ToString().Equals("0"))
                        {
                            m_channelsAdminStateList.Add(i, false);
                            m_channelsAdminStateFreqList.Add(frequency, false);
                        }

                        frequency += p_freqResolution;
                    }
                    // Runs only after the whole string is parsed, since it needs the first and
                    // last enabled frequencies.
                    BuildOccupiedBwRange();
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        public void InitChannelsAdminStateData(String p_channelsAdminState, Int32 p_minFreq, Int32 p_freqResolution)
        {
            try
            {
                BuildChannelsAdminStateList(p_channelsAdminState, p_minFreq, p_freqResolution);
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

        }

        /// <summary>
        /// Linear search by CBWValue; a null or empty collection gives false.
        /// </summary>
        public static bool IfContainsCbw(int p_cbwValue, ICollection<CCBWItemWrapper> p_list)
        {
            bool ifContains = false;

            if (p_list == null || p_list.Count == 0)
                return false;

            foreach (CCBWItemWrapper item in p_list)
            {
                if (p_cbwValue == item.CBWValue)
                {
                    ifContains = true;
                    break;
                }
            }

            return ifContains;
        }
    }

    /// <summary>
    /// This class wraps numeric CBW. it needs to wrap a numeric value
    /// to another one without loosing original numeric representation
    /// </summary>
    public class CCBWItemWrapper1000 : CCBWItemWrapper
    {
        public CCBWItemWrapper1000(int p_value, GlobalConsts.eCBWACSStates  p_state, int p_index)
            : base(p_value, p_state, p_index)
        {
        }
    }

    /// <summary>
    /// This class wraps numeric CBW. it needs to wrap a numeric value
    /// to another one without loosing original numeric representation
    /// </summary>
    public class CCBWItemWrapper2000 : CCBWItemWrapper
    {
        private eConflictStates m_conflictState ;
        
        internal eConflictStates ConflictState
        {
            get
            {
                return m_conflictState;
            }
        }

        internal CCBWItemWrapper2000(int p_value, GlobalConsts.eCBWACSStates p_state,
                           eConflictStates p_conflictState, int p_index)
            : base(p_value, p_state, p_index)
        {
            m_conflictState = p_conflictState;
        }

        /// <summary>
        /// conflict with RMT states
        /// </summary>
        public enum eConflictStates
        {
            /// <summary>
            /// eNone is -1 and the rest start at 1, so eConflictSingle is 2 and eConflictDual is 3.
            /// </summary>
            eNone = -1,
            eNoConflict = 1,
            eConflictSingle,
            eConflictDual
        }
    }
}
