/*
 * Holds one spectrum analysis result: an operation state, per-channel data sorted by channel
 * number, the receive power of two antennas and a channel timestamp. The timestamp is stored as an
 * offset from system up time and turned into text on each read by CalcTimeStamp, which adds the
 * offset to a base time. That base is the construction time until CalcSysUpTime replaces it. Clear
 * resets the state and empties the table, while Dispose only empties the table, and IsDataValid
 * depends on the table alone.
 */
using System;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// This class contains the cspectrum analysis in diferent manner represtntaions.
    /// </summary>
    public class CSpectrumAnalysis : IDisposable
    {
         #region Enum
        public enum eSpectrumOperStates
        {
            /// <summary>
            /// The aliases further down share values with these members, so a switch cannot list an
            /// alias and its original as separate case labels, and ToString may return either name
            /// for a shared value.
            /// </summary>
            eNotSupported = 1,
            eStop = 2,
            eStart = 3,
            eRestart = 4,
            // 025's names.
            Disabled = eNotSupported, ERestart = eRestart, Init = eStart,
        }
       #endregion

        #region member fields

        private double m_channelTimestamp;
        private DateTime m_sysUpTime;
        private int m_rxPowerAntB;
        private int m_rxPowerAntA;
       
      
       // Dictionary data<Channel Number, Detector>
        private SortedDictionary<int, BLConsts.SSpectrumData> m_specTable;
        #endregion 

      #region constructor/methods

        public CSpectrumAnalysis()
        {
            SpecOperState = eSpectrumOperStates.eNotSupported;
            // -1 makes GetChannelTimestamp return an empty string until a positive timestamp is
            // stored; the two power values also read -1 until they are set.
            m_channelTimestamp = -1;
            // Base time for CalcTimeStamp until CalcSysUpTime replaces it.
            m_sysUpTime = DateTime.Now;
            m_rxPowerAntB = -1;
            m_rxPowerAntA = -1;      
            m_specTable = new SortedDictionary<int, BLConsts.SSpectrumData>();

          
        }

        /// <summary>
        /// Calculates the time stamp.
        /// </summary>
        /// <param name="p_timeFromUp">System up Time.</param>
        internal string CalcTimeStamp(double p_timeFromUp)
        {
            // Zero or negative input gives an empty string. The input is divided by 100 before
            // AddSeconds, so it counts hundredths of a second; for example, 12345 adds 123.45
            // seconds to m_sysUpTime. The result uses the current culture's default DateTime
            // format.
            if (p_timeFromUp > 0)
            {
                return m_sysUpTime.AddSeconds(p_timeFromUp / 100).ToString();
            }
            return string.Empty;
        }

        internal void CalcSysUpTime(double p_upTime)
        {
            // Whatever GlobalMethods.CalcSysUpTime returns becomes the base for all later
            // timestamps. Because the text is computed on each read, this also shifts timestamps
            // that are already stored.
            m_sysUpTime = GlobalMethods.CalcSysUpTime(p_upTime);
        }

        public void Clear()
        {
            // Unlike Dispose, this also resets the operation state.
            SpecOperState = eSpectrumOperStates.eNotSupported;
            if (m_specTable != null)
            {
                m_specTable.Clear();
            }
        }


        #endregion


        #region properties
        internal double ChannelTimestampFromUpTime
        {
            get { return m_channelTimestamp; }
            set { m_channelTimestamp = value; }
        }

        /// <summary>
        /// Recomputed on every read from the stored offset and the current base time.
        /// </summary>
        public string GetChannelTimestamp
        {
            get { return CalcTimeStamp(m_channelTimestamp); }
        }


        public eSpectrumOperStates SpecOperState
        {
            get;
            internal set;
        }

        /// <summary>
        /// Write-only internal setter, paired with the public GetRxPowerAntA getter; RxPowerAntB
        /// below follows the same pattern.
        /// </summary>
        internal int RxPowerAntA
        {
            set  {m_rxPowerAntA = value; }
        }

        /// <summary>
        /// Gets the receive power ant A.
        /// </summary>
       public  int GetRxPowerAntA
        {
             get { return m_rxPowerAntA; }
        }

       internal int RxPowerAntB
       {
           set { m_rxPowerAntB = value; }
       }

        /// <summary>
        /// Gets the receive power ant B.
        /// </summary>
       public int GetRxPowerAntB
       {
           get { return m_rxPowerAntB; }
       }

        public SortedDictionary<int, BLConsts.SSpectrumData> SpectrumDataTable
        {
            get { return m_specTable; }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is a valid data.
        /// </summary>
        public bool IsDataValid
        {
            get
            {
               // Only the table size matters here, so a result with a state or power values but an
               // empty table is reported as not valid.
               if (m_specTable.Count > 0)
                   return true;
                
				return false; 
            }
        }

        public int Timeout
        {
            get;
            set;
        }
        
        #endregion

        /// <summary>
        /// Releases the spectrum data.
        /// </summary>
        public void Dispose()
        {
            // Leaves SpecOperState, the power values and the timestamp as they are, and the table
            // can be filled again after this call.
            if (m_specTable != null)
            {
                m_specTable.Clear();
            }
        }
    }
}
