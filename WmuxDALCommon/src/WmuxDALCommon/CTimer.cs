using WmuxCommonCS;
namespace WmuxDALCommon
{
    /// <summary>
    /// This class is a timer class which enables sequential actions. each action is with a differnet time delta.
    /// It implements IDisposable interface.
    /// The way it works is as below:
    /// There are three Timer types: fast, medium and slow. Each of these timers will fire the Fire event in different frequency.
    /// Additiionally, there is a regular timer - called monitor timer, which will fire the Fire event in a configurable interval.
    /// User should invoke the add action method with different action to be done at different time. The action that was scheduled to 
    /// happen next will be initiated (if time apply). Only one action will be initiated at a time.
    /// There will be an event FireEventHandler that will get invoked every time one of the Timers is raised and the action encapsulated
    /// will get executed. This event is public to all sub classes.
    /// </summary>
    public class CTimer : System.IDisposable
    {
        /// <summary>
        /// Values differ from the FAST_MUL, MEDIUM_MUL and SLOW_MUL counter values; the enum only
        /// labels the tick, and is never compared with m_timerTypeAction.Counter.
        /// </summary>
        public enum eTimerType
        {
            eTimerTypeFast = 1,
            eTimerTypeMedium = 3,
            eTimerTypeSlow = 7
        };

        /// <summary>
        /// An event that the caller can subscribe to.
        /// </summary>
        public event FireEventHandler Fire;

        /// <summary>
        /// Default Constructor.
        /// Creates a CTimer instance with a default Slow timer type
        /// </summary>
        public CTimer(int p_interval)
        {
            // Kept sorted by Counter ascending, so the action due soonest is always at index 0 and
            // each tick only checks that entry.
            m_actionsList = new System.Collections.ArrayList();
            //Timer initializations
            m_timer = new System.Timers.Timer();
            // The base tick is one second; every action counter and the monitor counter count
            // these ticks.
            m_timer.Interval = 1000;
            m_timer.Enabled = false;                                //initial state of timer is disabled
            // Until the first tick, TimerType reports Slow; after that SetMonitorType recomputes
            // it on every tick.
            m_timerType = eTimerType.eTimerTypeSlow;                //default timer type is slow
            //m_timerTypeAction is used to control the core timer class by counting number of events raised by each actions.
            //On default timer type this action encapsulates default action (no action) 
            m_timerTypeAction = new CAction(CAction.eScheduleActions.eSANone, SLOW_MUL);

            //actions list is used to schedule the actions taken and keep track of missing callbacks events between the actions

            //monitor action is used to schedule actions taken by the upper caller class
            m_monitorInterval = (int)System.Math.Round((double)(p_interval / 1000));
            // The default action has counter 0, so the monitor counter stays 0 unless p_interval
            // is above 1000.
            m_monitorAction = new CAction();
            // With p_interval 5000 the monitor counter starts at 5 and counts down one per tick.
            if (p_interval > 1000)
            {
                //set this only if its > 1000, since in this case it will not be incharge of sending the callback create new timer type callback
                m_monitorAction.Counter = m_monitorInterval;
            }
            // Subscribed once here; removeHandlers undoes it during Dispose.
            addHandlers();
        }

        /// <summary>
        /// The finalizer routes into the same Dispose as explicit disposal; m_disposed makes the
        /// second call a no-op.
        /// </summary>
        ~CTimer()
        {
            try
            {
                Dispose();
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        #region IDisposable Members

        public void Dispose()
        {
            Dispose(true);
        }

        protected virtual void Dispose(bool disposing)
        {
            try
            {
                // Guards against repeated disposal, since both Dispose() and the finalizer reach
                // this method.
                if (!m_disposed)
                {
                    if (disposing)
                    {
                        // Unsubscribe before disposing the timer, so no further Elapsed callbacks
                        // reach this instance.
                        removeHandlers();
                        killTimer();
                        if (m_actionsList != null)
                        {
                            m_actionsList.Clear();
                            m_actionsList = null;
                        }
                    }

                    m_disposed = true;
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        #endregion

        #region Timers initializations
        /// <summary>
        /// Events subscription
        /// </summary>
        private void addHandlers()
        {
            try
            {
                if (m_timer != null)
                {
                    m_timer.Elapsed += new System.Timers.ElapsedEventHandler(m_timer_Elapsed);
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// Events un-subscription
        /// </summary>
        private void removeHandlers()
        {
            try
            {
                if (m_timer != null)
                {
                    m_timer.Elapsed -= new System.Timers.ElapsedEventHandler(m_timer_Elapsed);
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        private void killTimer()
        {
            try
            {
                if (m_timer != null)
                {
                    m_timer.Enabled = false;
                    m_timer.Dispose();
                    m_timer = null;
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// Retrive timer type 
        /// </summary>
        private void SetMonitorType()
        {
            try
            {
                // The counter cycles 4,3,2,1 and then is reset, giving ticks in the order Slow,
                // Fast, Medium, Fast and repeating every four ticks.
                switch (m_timerTypeAction.Counter)
                {

                    case SLOW_MUL:
                        m_timerType = eTimerType.eTimerTypeSlow;
                        break;

                    case MEDIUM_MUL:
                        m_timerType = eTimerType.eTimerTypeMedium;
                        break;

                    case FAST_MUL:
                        m_timerType = eTimerType.eTimerTypeFast;
                        // Set to 5 so that the decrement below brings it back to SLOW_MUL (4) for
                        // the next tick.
                        m_timerTypeAction.Counter = CAction.DEFAULT_SERVICES_UPDATE_COUNTER + 1;
                        break;

                    default:
                        m_timerType = eTimerType.eTimerTypeFast;
                        break;
                }

                m_timerTypeAction.decreaseCounter();
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// Returns the first action with this name, or null when none is scheduled or the list is
        /// gone.
        /// </summary>
        private CAction findAction(CAction.eScheduleActions p_actionName)
        {
            CAction action = null;
            try
            {
                if (m_actionsList != null)
                {
                    foreach(CAction val in m_actionsList)
                    {
                        if (val != null && val.Name == p_actionName)
                        {
                            action = val;
                            break;
                        }
                    }
                }
                else
                {
                    ErrorLogger.addToLog("Action list not initialized", "none", LogLevel.DEBUG);
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }

            return action;
        }
        #endregion

        #region Actions methods
        /// <summary>
        /// This method adds an action and starts the timer.
        /// 
        /// 1) Each "slow timer type" the data will be sent every 4 seconds, but the HSS will be checked every 10 seconds. 
        /// This is to ensure the HSS is checked (leader HSU election) 
        /// before we start sending data so we have a valid DWPF to send.
        /// 
        /// 2) When changes occur - the HSU controllers will be checked and the data will be sent immediately after. 
        /// This is to ensure immediate response.
        /// This algorithm will be accomplished by the user of the timer
        /// </summary>
        /// <param name="p_actionName"></param>
        public void addAction(CAction.eScheduleActions p_actionName)
        {
            try
            {
                // Only these three names schedule anything. Any other value, including eSANone, is
                // ignored and does not start the timer.
                switch (p_actionName)
                {
                    case CAction.eScheduleActions.eSAUpdateServices:
                        addAction(p_actionName, CAction.DEFAULT_SERVICES_UPDATE_COUNTER);
                        break;
                    case CAction.eScheduleActions.eSAChangesActivated:
                        addAction(p_actionName, CAction.DEFAULT_CHANGES_ACTIVATED_COUNTER);
                        break;
                    case CAction.eScheduleActions.eSASpectrum:
                        addAction(p_actionName, CAction.SPECTRUM_COUNTER);
                        break;
                    default:
                        break;
                }
            }
            catch (System.Exception excep)
            {
               ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// This method adds an action (with a custom counter) and starts the timer.
        /// The action will be executed 'p_counter' callbacks from the current time.
        /// If the action is already scheduled, his counter will be replaced with the new one.
        /// </summary>
        /// <param name="p_actionName">Specifies which action to initiate</param>
        /// <param name="p_counter">Specifies in how many timer events to initiate action</param>
        public void addAction(CAction.eScheduleActions p_actionName, int p_counter)
        {
            lock (m_actionsLock)
            try
            {
                // An existing entry is replaced only when the new counter is larger. An equal or
                // smaller request leaves the existing counter as it is, so at most one entry per
                // name is kept.
                CAction actionObj = new CAction(p_actionName, p_counter);

                CAction temp = null;
                if (m_actionsList != null)
                {
                    temp = findAction(p_actionName);
                    if (temp != null)
                    {
                        if (temp.Counter < actionObj.Counter)
                        {
                            m_actionsList.Remove(temp);
                            ErrorLogger.addToLog("Action already exist. Removed from the list.", actionObj.Name.ToString(), LogLevel.INFO);
                            m_actionsList.Add(actionObj);
                        }
                    }
                    else
                    {
                        m_actionsList.Add(actionObj);
                    }
                    //else ignore since counter is currently lower then requested
                }
                // Re-sorting after every insert keeps the soonest action at index 0.
                // ArrayList.Sort is not stable, so actions with equal counters may swap places.
                m_actionsList.Sort();

                // Adding an action also starts the timer when it is stopped.
                startTimer();
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// This method removes an action from the scheduled action's list.
        /// Action with the specified name p_actionName will be searched and removed from the list of scheduled action.
        /// </summary>
        internal void removeAction(CAction.eScheduleActions p_actionName)
        {
            lock (m_actionsLock)
            try
            {
                if (m_actionsList != null)
                {
                    // Only the first match is removed. The break is required because removing from
                    // an ArrayList inside foreach would throw on the next iteration.
                    foreach(CAction actionObj in m_actionsList)
                    {
                        if (actionObj.Name == p_actionName)
                        {
                            m_actionsList.Remove(actionObj);
                            break;
                        }
                    }
                }
                else
                {
                    ErrorLogger.addToLog("Action list not initialized", "none", LogLevel.DEBUG);
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// This method removes all actions from the scheduled action's list.
        /// </summary>
        public void removeAllActions()
        {
            lock (m_actionsLock)
            try
            {
                if (m_actionsList != null)
                {
                    m_actionsList.Clear();
                }
                else
                {
                    ErrorLogger.addToLog("Action list not initialized", "none", LogLevel.DEBUG);
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// This method starts the timer
        /// </summary>
        public void startTimer()
        {
            try
            {
                if (m_timer != null && !m_timer.Enabled)
                {
                    m_timer.Enabled = true;
                }
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// This method stops the timer and removes all pending actions
        /// </summary>
        public void StopTimer()
        {
            try
            {
                if (m_timer != null)
                {
                    m_timer.Enabled = false;
                }
                // Clears pending actions but leaves the Slow/Medium/Fast cycle and the monitor
                // counter where they were.
                removeAllActions();
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
            }
        }

        /// <summary>
        /// This method fires an event based on each API calls by order of named time. It fires an event (if such exist) in order to notify the subscriber 
        /// whether to activate an action
        /// </summary>
        /// <param name="sender"> (should not be used)</param>
        /// <param name="e">The eTimerType to fire and action related</param>
        private void m_timer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            try
            {
                // Skips the tick when a handler is still running, because System.Timers.Timer can
                // raise Elapsed concurrently on pool threads. syncPoint is kept per CTimer
                // instance, so other instances keep ticking.
                if (System.Threading.Interlocked.CompareExchange(ref syncPoint, 1, 0) != 0)
                {
                    return;
                }

                FireEventArgs args = null;

                CAction actionObj = null;
                if (m_actionsList != null)
                {
                    lock (m_actionsLock)
                    if (m_actionsList.Count > 0)
                    {
                        try
                        {
                            //decrement all actions scheduled
                            foreach(object val in m_actionsList)
                            {
                                ((CAction)val).decreaseCounter();
                            }

                            //check only the first element in the list for activation
                            if (((CAction)m_actionsList[0]).Counter <= 0)
                            {
                                actionObj = (CAction)m_actionsList[0];
                                //Remove the action about to be initiated
                                m_actionsList.RemoveAt(0);
                            }
                        }
                        catch (System.Exception ee)
                        {
                            ErrorLogger.addToLog(ee.StackTrace, ee.Message);
                            // If the scan fails, an empty action is fired instead, so subscribers
                            // still get their tick.
                            actionObj = new CAction();
                        }
                    }
                    else
                    {
                        // With nothing scheduled, an eSANone action still fires every tick.
                        actionObj = new CAction();
                    }
                }
                else
                {
                    ErrorLogger.addToLog("Action list not initialized", "none", LogLevel.DEBUG);
                }

                SetMonitorType();

                // The monitor counter only counts down when the interval is more than one second.
                if (m_monitorInterval > 1)
                {
                    m_monitorAction.decreaseCounter();
                }

                //Fire the next action
                args = new FireEventArgs(actionObj);
                args.MonitorCounter = m_monitorAction.Counter;
                // Raised on the timer's thread-pool thread, so subscribers that touch WPF objects
                // must marshal to the UI thread.
                if (Fire != null)
                {
                    //always fire. even if the actionObj is Empty. Empty chance is used for "Async communication time out" - the main worker will take care about the next command
                    //in queue
                    Fire(this, args);
                }

                // Reloaded after Fire, so subscribers see a counter of 0 or less on the tick where
                // it expires.
                if (m_monitorInterval > 1 && m_monitorAction.Counter <= 0)
                {
                    //always restart the monitor timer
                    m_monitorAction.Counter = m_monitorInterval;
                }
                // Released on both the normal path and the exception path, so one failure cannot
                // block all later ticks.
                syncPoint = 0;
            }
            catch (System.Exception excep)
            {
                ErrorLogger.addToLog(excep.StackTrace, excep.Message);
                syncPoint = 0;
            }
        }
        #endregion

        #region Properties

        public eTimerType TimerType
        {
            get { return m_timerType; }
        }

        public int MonitorInterval
        {
            set
            {
                // value is in milliseconds. For example, 10000 gives a monitor counter of 10
                // ticks, and anything up to 1999 turns counting off.
                m_monitorInterval = (int)System.Math.Round((double)(value / 1000));
                if (m_monitorInterval > 1)
                {
                    m_monitorAction.Counter = m_monitorInterval;
                }
                else
                {
                    m_monitorAction.Counter = 0;
                }
            }
        }
        #endregion


        #region Members

        private const int FAST_MUL = 1;
        private const int MEDIUM_MUL = 2;
        private const int SLOW_MUL = 4;

        private bool m_disposed;

        /// <summary>
        /// Hold a list of all schaduled actions
        /// </summary>
        private System.Collections.ArrayList m_actionsList;
        private readonly object m_actionsLock = new object();

        /// <summary>
        /// Hold an instance of the main timer that callsback events on 1 seconds interval
        /// </summary>
        private System.Timers.Timer m_timer;                    //Internal Windows timer that callback events on 1 second interval.
        /// <summary>
        /// Interval of each tick (callbacks)
        /// </summary>
        private eTimerType m_timerType;                         //Timer type - Fast, Medium or Slow.
        /// <summary>
        /// To be used internally by the object evaluating each tick type
        /// </summary>
        private CAction m_timerTypeAction;                      //Encapsulation of action to be taken given the correct event type
        /// <summary>
        /// Action that will be initiatated by the subscriber on each timer monitor interval
        /// </summary>
        private CAction m_monitorAction;
        private int m_monitorInterval;
        /// <summary>
        /// Kept per timer, so one instance's running handler does not skip another's ticks.
        /// </summary>
        private int syncPoint = 0;
        #endregion
    }


}
