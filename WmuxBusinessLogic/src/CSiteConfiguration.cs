/*
 * Holds a site's system parameters and port states as a plain data object with no logic. Every
 * setter is internal, so code in this assembly fills it and other code only reads it. Strings
 * start empty, AgingTime starts at -1 and the counts start at 0. The two dictionaries stay null
 * until assigned, so readers must check them before use.
 */
using System.Collections.Generic;
using System.Windows;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /// <summary>
    /// CSiteConfiguration contains the site system parameters and port states
    /// </summary>
    public class CSiteConfiguration
    {
        #region SysParams  member fields
	       /// <summary>
	       /// Starting at string.Empty means these getters return "" rather than null, unless null
	       /// is assigned later.
	       /// </summary>
	       private string m_sysDescr = string.Empty;
	       private string m_sysName = string.Empty;
	       private string m_sysContact = string.Empty ;
	       private string m_sysUptime = string.Empty;
           private string m_ntpServerDt = string.Empty;
           private string m_offsetDt = string.Empty;
           private string m_realDt = string.Empty;
           /// <summary>
           /// -1 marks an aging time that has not been set.
           /// </summary>
           private int m_agingTime = -1;
        #endregion

        #region LanPort, Ethernet Port and External Alarms In member fields
        	/// <summary>
        	/// These counts are set separately from the dictionaries and are not taken from their
        	/// Count, so a count and its dictionary can disagree if only one is updated.
        	/// </summary>
        	private int m_numOfLanPorts = 0;
	        private int m_numOfEthPorts = 0;
            /// <summary>
            /// Null until EthPortStates is assigned, since no constructor creates it;
            /// m_extAlarmsInStates below behaves the same way.
            /// </summary>
            private Dictionary<int,SEthPortStates> m_ethPortStates;

      	    private int m_numOfExtAlarms = 0;
            private Dictionary<int, SExtAlarmsInStates> m_extAlarmsInStates;
        #endregion

        #region Properties
        /// <summary>
        /// GetSysDescription -Gets the ODU System Description value
        /// </summary>
        public string SysDescription
        {
            get { return m_sysDescr; }
            internal set { m_sysDescr = value; }
        }

        /// <summary>
        /// GetSysName -Gets the ODU System name
        /// </summary>
        public string SysName
        {
            get { return m_sysName; }
            internal set { m_sysName = value; }
        }

        /// <summary>
        /// GetSysContact -Gets the ODU System Contact value
        /// </summary>
        public string SysContact
        {
            get { return m_sysContact; }
            internal set { m_sysContact = value; }
        }
        public string SysUptime
        {
            get { return m_sysUptime; }
            internal set { m_sysUptime = value; }
        }

        public string NtpServerDt
        {
            get { return m_ntpServerDt; }
            internal set { m_ntpServerDt = value; }
        }

        public string OffsetDt
        {
            get { return m_offsetDt; }
            internal set { m_offsetDt = value; }
        }

        public string RealDt
        {
            get { return m_realDt; }
            internal set { m_realDt = value; }
        }

        /// <summary>
        /// Returns -1 until a value has been set.
        /// </summary>
        public int AgingTime
        {
            get { return m_agingTime; }
            internal set { m_agingTime = value; }
        }

        public int NumOfLanPorts
        {
            get{ return m_numOfLanPorts;}
            internal set{ m_numOfLanPorts = value;}
        }
        public int NumOfEthPorts
        {
            get{ return m_numOfEthPorts;}
            internal set { m_numOfEthPorts = value; }
        }

        /// <summary>
        /// The setter replaces the whole dictionary reference and the getter hands out that same
        /// instance, so a change one reader makes is seen by every other reader.
        /// </summary>
        public Dictionary<int,SEthPortStates>EthPortStates
        {
            get{ return m_ethPortStates;}
            internal set { m_ethPortStates = value; }
        }

        /// <summary>
        /// The External Alarms In
        /// </summary>
        public int NumOfExtAlarms
        {
            get { return m_numOfExtAlarms; }
            internal set { m_numOfExtAlarms = value; }
        }
        public Dictionary<int, SExtAlarmsInStates> ExtAlarmsInStates
        {
            get { return m_extAlarmsInStates; }
            internal set { m_extAlarmsInStates = value; }
        }

        /// <summary>
        /// These auto-properties hold their type's default, false or the enum's zero value, until
        /// they are assigned.
        /// </summary>
        public bool OduGbeSupported
        {
            get;
            internal set;
        }

        public GlobalConsts.eWISupportState WiSupportedState
        {
            get;
            internal set; 
        }

        public bool OduVlanSupported
        {
            get;
            internal set; 
        }

        public eIduVlanMode IduVlanMode
        {
            get;
            internal set; 
        }

        public GlobalConsts.SnmpMode SnmpModel
        {
            get;
            internal set;
        }
        #endregion
    }
}
