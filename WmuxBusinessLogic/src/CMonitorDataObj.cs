using System;
using System.Windows.Forms;
using WmuxCommonCS;

/*
 * This class keeps the 'snmp data'- data received via snmp from the hw, for each unit that the
 * application manages, such as unit1, unit2, unit3, unit4, etc . The data is sent to each real unit
 * data structure.
 */

namespace WmuxBusinessLogic
{
    /// <summary>
    /// Holds data that is received from HW
    /// There should be a derivate class from this
    /// TDM, Ethernet, MAIN, All ODUs, IDUs
    /// </summary>
    public abstract class CMonitorDataObj
    {
         /// <summary>
        /// This method is used to retrieve the status of a TDM line
        /// </summary>
        public abstract int get_TDMLineStatus(int p_index);
        public abstract string get_TDMCurrentDrops(int p_index);

        public abstract string TDMCurrentDrops
        {
            get;
        }

       public abstract string TDMCurrentBlocks
        {
            get;
        }

         public abstract int RSSBalance
        {
            get;
        }
#region variables
         /// <summary>
         /// Flag used to decide if this data is from Local or Remote unit
         /// </summary>
          protected bool m_isLocal = true;
         /// <summary>
         /// stores the rate of rx power
         /// </summary>
        protected int m_RXPower;
        /// <summary>
        /// total frames - for ethernet traffic 
        /// </summary>
        protected string m_TotalFrames;
        /// <summary>
        /// bad frames - for ethernet traffic 
        /// </summary>
        protected string m_BadFrames;
        /// <summary>
        /// number of bytes received by the port
        /// </summary>
        protected string m_PortInBytes;
        /// <summary>
        /// number of bytes sent by the port
        /// </summary>
        protected string m_PortOutBytes;
        /// <summary>
        /// number of frames received by the port
        /// </summary>
        protected string m_PortInFrames;
        /// <summary>
        /// number of frames sent by the port
        /// </summary>
        protected string m_PortOutFrames;
        /// <summary>
        /// Throuput on rx port calculated inside the UI
        /// </summary>
        protected string m_rxRateFrames;
        protected string m_txRateKBps;
        protected string m_txRateFrames;
        protected string m_rxRateKBps;
        protected string m_tdmCurLineStatuses;
#endregion

#region properties

        public int RXPower
        {
            get 
            { 
                return m_RXPower; 
            }
        }
        public string TotalFrames
        {
            get 
            { 
                return m_TotalFrames; 
            }
        }

        public string BadFrames
        {
            get 
            { 
                return m_BadFrames; 
            }
        }

        public string PortInBytes
        {
            get 
            { 
                return m_PortInBytes; 
            }
        }

        public string PortOutBytes
        {
            get 
            { 
                return m_PortOutBytes; 
            }
        }

        public string PortInFrames
        {
            get 
            { 
                return m_PortInFrames; 
            }
        }

        public string PortOutFrames
        {
            get 
            { 
                return m_PortOutFrames; 
            }
        }

        /// <summary>
        /// The rate properties are writable because the UI computes them. The raw counters have no
        /// setter and only change through UpdateData or ResetData in derived classes.
        /// </summary>
        public string RxRateFrames
        {
            get
            {
                return this.m_rxRateFrames;
            }
            set
            {
                m_rxRateFrames = value;
            }
        }

        public string TxRateFrames
        {
            get
            {
                return this.m_txRateFrames;
            }
            set
            {
                m_txRateFrames = value;
            }
        }

        public string RxRateKBps
        {
            get
            {
                return this.m_rxRateKBps;
            }
            set
            {
                m_rxRateKBps = value;
            }
        }

        public string TxRateKBps
        {
            get
            {
                return this.m_txRateKBps;
            }
            set
            {
                m_txRateKBps = value;
            }
        }

        public string TDMLineStatuses
        {
            get
            {
                return m_tdmCurLineStatuses;
            }
        }
       
#endregion

        /// <summary>
        /// The local or remote flag is fixed here for the lifetime of the object. The rate fields
        /// are not set and stay null until the UI assigns them.
        /// </summary>
        public CMonitorDataObj(bool p_isLocal)
        {
            m_isLocal = p_isLocal;
            // -1 marks the receive power as not yet read. ResetData sets the same value back.
            m_RXPower = -1;
            m_TotalFrames = string.Empty;  
            m_BadFrames = string.Empty; 
            m_PortInBytes = string.Empty;
            m_PortOutBytes = string.Empty; 
            m_PortInFrames = string.Empty; 
            m_PortOutFrames = string.Empty;
            m_tdmCurLineStatuses = string.Empty;
        }

        /// <summary>
        /// update the data received pass it to the proper buffer ( local or remote)
        /// </summary>
        internal virtual void UpdateData(SMonitorDetails p_details)
        {
            // Each derived class must override the overload its unit type receives. Calling the
            // base version always throws.
            throw new Exception("The method or operation is not implemented in base class.");
        }

        /// <summary>
        /// update the data received pass it to the proper buffer ( local or remote)
        /// </summary>
        internal virtual void UpdateData(SMonitor2000Details p_details)
        {
            throw new Exception("The method or operation is not implemented in base class.");
        }

        /// <summary>
        /// reset the data in the member variables holding the monitor data
        /// </summary>
        internal virtual void ResetData()
        {
            try
            {
                m_RXPower = -1;
                // After a reset the counters read "-1", while a freshly built object holds empty
                // strings. Consumers may see either form for "no data".
                m_TotalFrames = (-1).ToString();
                m_BadFrames = (-1).ToString();
                m_PortInBytes = (-1).ToString();
                m_PortOutBytes = (-1).ToString();
                m_PortInFrames = (-1).ToString();
                m_PortOutFrames = (-1).ToString();
                m_tdmCurLineStatuses = string.Empty;
            }
            catch (Exception exe)
            {
                ErrorLogger.addToLog(exe.StackTrace, exe.Message);
            }
        }

        /// <summary>
        /// converts a string of trunk statuses to an array
        /// </summary>
        public static GlobalConsts.eTrunkStatus[] ConvertTrunksStatusesToArray(string p_curStatuses)
        {
            try
            {

                var statArr = new string[1];
                GlobalConsts.eTrunkStatus[] retStat = null;
                // An empty string returns null, not an empty array. Callers must handle both null
                // and the empty array returned on a parse error.
                if (!p_curStatuses.Equals(string.Empty) && p_curStatuses.Length > 0)
                {
                    statArr = p_curStatuses.Split('.');
                    // The last split element is dropped, so the string is expected to end with a
                    // '.' after the final status. For example, "1.0.2." splits into four parts and
                    // yields three statuses. A string without the trailing dot loses its last
                    // status.
                    retStat = new GlobalConsts.eTrunkStatus[statArr.Length - 1];
                    for (int i = 0; i < retStat.Length; i++)
                    {
                        // The number is cast straight to the enum without a range check, so an
                        // unknown code becomes an undefined enum value rather than an error.
                        retStat[i] = (GlobalConsts.eTrunkStatus)Convert.ToInt32(statArr[i]);
                    }
                }
                return retStat;
            }
            catch (Exception exe)
            {
                // A null input or a non-numeric part ends up here. The caller then gets an empty
                // array and the error is only logged.
                ErrorLogger.addToLog(exe.StackTrace, exe.Message);
                return new GlobalConsts.eTrunkStatus[0];
            }
        
        }/*convertTrunksStatusesToArray()*/

    }//CMonitorDataObj

}//ns WmuxBusinessLogic
