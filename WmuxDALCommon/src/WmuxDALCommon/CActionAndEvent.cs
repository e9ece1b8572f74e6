using System;

using WmuxCommonCS;
namespace WmuxDALCommon
{
    /// <summary>
    /// This class encapsulate action and provide means related to action handling.
    /// It implements IComparable interface
    /// </summary>
    public class CAction : System.IComparable
    {
        public enum eScheduleActions
        {
            eSANone = -1,               //Action was not specified
            eSAUpdateServices = 1,      //Update the HSU services
            eSAChangesActivated = 2,     //Track changes occur in the network (rather then SNMP get of HSU's)
            eSASpectrum = 3,            //Used to enable spectrum periodical read functionality
            // Actions of the point-to-point link managers (019 CODUReflectionManager, CODULinkManager2000).
            eSendServiceUpdatedEvent = 4,
            eActivateMonitorConfigData = 5,
            eSetNSCellsData = 6,
            ACTION_GET_LINKID = 7,
            GetHssData = 8,
            GetConfigurationData = 9,
            Update = 10,
            eSetRefreshTimer = eSASpectrum
        }

        /// <summary>
        /// All counters are in one-second ticks; for example, services update four ticks after
        /// being added.
        /// </summary>
        public const int DEFAULT_SERVICES_UPDATE_COUNTER = 4;
        public const int DEFAULT_CHANGES_ACTIVATED_COUNTER = 10;
        internal const int SPECTRUM_COUNTER = 2;

        /// <summary>
        /// An instance of this class is being passed as an argument to the TimerHandler once timer ticks.
        /// </summary>
        /// <param name="p_name"> Specify what action had been caused the timer tick</param>
        /// <param name="p_counter">Specify by what value to start the counter. The counter will decrement till zero - that is its value when action should requested. </param>
        public CAction(eScheduleActions p_name, int p_counter)
        {
            m_name = p_name;
            m_counter = p_counter;
        }

        /// <summary>
        /// The counter stays 0, so an action made this way is already due.
        /// </summary>
        public CAction()
        {
            m_name = eScheduleActions.eSANone;
        }

        /// <summary>
        /// use this method to reduce (not requested yet) timer action
        /// </summary>
        internal void decreaseCounter()
        {
            // Not bounded below; an overdue action that is not at the head of the list keeps going
            // negative.
            --m_counter;
        }

        /// <summary>
        /// Use to transfer an action into "active" state (will not be decreased)
        /// </summary>
        internal void resetCounter()
        {
            m_counter = 0;
        }
        #region Properties

        internal eScheduleActions Name
        {
            get
            {
                return m_name;
            }
        }

        internal int Counter
        {
            get
            {
                return m_counter;
            }

            set
            {
                m_counter = value;
            }
        }

        #endregion

        #region IComparable Members

        /// <summary>
        /// Orders by Counter only, and ignores Name. A non-CAction argument is logged and treated
        /// as equal rather than thrown to the caller.
        /// </summary>
        public int CompareTo(object obj)
        {
            Int32 retVal;
            try
            {
                if (! (obj is CAction))
                {
                    throw new System.InvalidCastException("This object is not of type CAction");
                }

                CAction other = (CAction)obj;

                //Only need to check the countered value since its the highest precidence
                Int32 tmpCounter = this.Counter;

                retVal = tmpCounter.CompareTo(other.Counter);
            }
            catch (Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
                retVal = 0;
            }
            return retVal;
        }

        #endregion

        private eScheduleActions m_name;
        private int m_counter;
    }
    /// <summary>
    /// This class is used as an argument when the event wrapped within the TimerHandler class is fired
    /// </summary>
    public class FireEventArgs : System.EventArgs
    {
        /// <summary>
        /// Default Constructor
        /// </summary>
        /// <param name="p_action">action to be reported</param>
        public FireEventArgs(CAction p_action)
        {
            // A null action becomes eSANone, so ActionName never dereferences null.
            if (p_action != null)
            {
                m_action = p_action;
            }
            else
            {
                m_action = new CAction(); //holds an empty action but time to refresh wmux DB
            }
        }


        /// <summary>
        /// Get the action that the class instance holds
        /// </summary>
        public CAction.eScheduleActions ActionName
        {
            get
            {
                return m_action.Name;
            }
        }

        /// <summary>
        /// Get the timer monitor interval
        /// </summary>
        public int MonitorCounter
        {
            get;
            internal set;
        }

        private CAction m_action;
    }
}
