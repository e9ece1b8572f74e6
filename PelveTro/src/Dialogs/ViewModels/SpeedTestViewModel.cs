/*
 * Runs an estimated throughput evaluation against a device, which is the CPE when one is given and
 * otherwise the base station. The start command sends a StartEvaluation operation, and once the
 * device accepts it, a 20-second timer resends that operation on every tick until the window
 * closes. Handlers on the CPE and base station state machines close the window after a
 * disconnection or a MIB access failure. Closing sends StopEvaluation if an evaluation is running.
 * Dispose then unhooks the handlers, drops the timer and clears the device references, so nothing
 * may use them afterwards.
 */
using System;
using System.Diagnostics;
using System.Linq.Expressions;
using System.Timers;
using System.Windows;
using System.Windows.Input;
using System.Windows.Threading;
using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Infra;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using static WmuxCommonCS.GlobalConsts;
using WmuxDALIntefaces;
using PelveTro.MainScreen.ViewModels;
using BraveRo;
using BraveRo.Dialogs.ViewModels;


namespace PelveTro.Dialogs.ViewModels
{
	public class SpeedTestViewModel : Screen
	{
        public string WindowTitle
        {
            get { return m_windowTitle; }

            set
            {
                m_windowTitle = value;
                NotifyOfPropertyChange(() => WindowTitle);
            }
        }

        #region Fields

        // Used for ploting sample time every 5 selecyed time units
        private const int MAX_MAJOR_DEVISION = 10;
        // Evaluation timer interval in ms
        private const double EVAL_ORDER_INTERVAL = 20000;

        #endregion Fields

        #region Properties

        public double LinkCapacityLimit
        {
            get
            {
                return _linkCapacityLimit;
            }
        }
        public int MajorDivisionsCount
        {
            get
            {
                // At 100 or more the scale uses 10 divisions; below that it uses one division per
                // 5 units, truncated; for example 40 gives 8, 8 gives 1 and 0 gives 0.
                if (LinkCapacityLimit >= 100)
                {
                    return MAX_MAJOR_DEVISION;
                }
                return (int)(_linkCapacityLimit / 5);
            }
        }
        public bool IsEvaluationEnabled
		{
			get { return _evaluationEnabled; }

			set
			{
				_evaluationEnabled = value;
				NotifyOfPropertyChange(() => IsEvaluationEnabled);
			}
		}
        public bool IsEvaluationInProcess
        {
            get { return _isEvaluationInProcess; }

            set
            {
                _isEvaluationInProcess = value;
                NotifyOfPropertyChange(() => IsEvaluationInProcess);
            }
        }
        public string DbaPerformanceText
        {
            get { return "Activating this feature may influence\nthe performance of Dynamic Bandwidth Allocation"; }
        }
        public bool IsDbaSupported
        {
            // Casts the base station's Support to ISupportMp.
            get { return ((ISupportMp)m_bts.Support).DynamicBandwidthAllocation; }
        }
        public string HelpID
		{
			// The full type name serves as the help identifier.
			get { return GetType().ToString(); }
		}
        public IDevice Device
        {
            get { return m_device; }
        }

        #endregion Properties

        #region Fields

        readonly string WINDOW_NAME = GlobalResource.genMsg_estimatedThroughputMenu;

        private IDevice m_device;
        private IBts m_bts;
        
        private double _linkCapacityLimit;
        private string m_windowTitle;

	    private string m_deviceMacAddress;
        bool _evaluationEnabled;
        private bool _isEvaluationInProcess;

        private Timer _evalTimer;

	    #endregion Fields

	    #region Commands
		
		public ICommand StartCommand
		{
			get
			{
				// Enabled only while IsEvaluationEnabled is true and re-checked when that property
				// changes; Evaluate clears it, so a run can start once per window.
				return ActionCommand
					.When(() => IsEvaluationEnabled)
					.Do(Evaluate)
					.RequeryOnPropertyChanged(this, "IsEvaluationEnabled");
			}
		}

		public ICommand CancelCommand
		{
			get { return new ActionCommand(() => TryClose()); }
		}

		#endregion Commands

        #region Implementation

        protected void SetStopEvaluation(ResultCallback<IUIResponse> callback = null)
        {
            // Sends the stored MAC address, or an empty one when none was stored; callback may be
            // null when the reply is not needed.
            DeviceMonitorViewModelBase.SetOperation(m_bts,
                    callback, new CpeOperationCmd
                    {
                        Operation = CpeOperation.StopEvaluation,
                        MacAddress = m_deviceMacAddress ?? string.Empty,
                        Parameter = 2,
                        AntTxMode = 3,

                    });		    
        }

        /// <summary>
        /// This will be either Estimated throughput, either marker tracking
        /// </summary>
        private void SetEvaluation()
        {
            // The first start and every timer tick send the same command; its reply goes to
            // SetEvalCallback.
            DeviceMonitorViewModelBase.SetOperation(m_bts, SetEvalCallback,
                new CpeOperationCmd
                {
                    Operation = CpeOperation.StartEvaluation,
                    MacAddress = m_deviceMacAddress,
                    Parameter = 3,
                    Time = 0
                });
        }

        // this functionality check for link when it has to disconnect
        private void SetEvalCallback(AsyncResponceEventArgs<IUIResponse> e)
        {
            //if not callback, or callback with an error, it means we are 
            //disconnected from the CPE, therefore, no need to continue with marker 
            if (e == null || e.Error != null)
            {
                // A failed or missing reply leaves the timer as it is: not started after the first
                // send, still running after later ones.
                Trace.WriteLine("ERROR: Callback received with an Error.");
                return;
            }

            IsEvaluationInProcess = true;
            StartEvaluationCycle();
        }

        protected void StartEvaluationCycle()
        {
            // Starts the timer only when it is stopped, so successful replies to later ticks do
            // not restart it.
            if (_evalTimer != null && !_evalTimer.Enabled)
            {
                _evalTimer.Start();
            }
        }

        //Needed for the Evaluation timer
        private void InitTimers()
        {
            // System.Timers.Timer repeats by default, so Elapsed fires every 20 seconds on a pool
            // thread until it is stopped.
            _evalTimer = new Timer(EVAL_ORDER_INTERVAL);
            _evalTimer.Elapsed += EvalTimerElapsedHandler;
        }

        protected virtual void RemoveTimers()
        {
            if (_evalTimer != null)
            {
                // Stopping ends further ticks; the null reference then makes StartEvaluationCycle
                // do nothing.
                _evalTimer.Stop();
                _evalTimer.Elapsed -= EvalTimerElapsedHandler; // unsubscribe handler
                _evalTimer = null;
            }
        }

        protected void EvalTimerElapsedHandler(object sender, ElapsedEventArgs e)
        {
            SetEvaluation();
        }

        #endregion Implementation

        #region Events

        private void AddEvents()
        {
            m_device.StateMachine.TransitionCompleted += CpeStateMachineTransitionCompleted;
            m_bts.StateMachine.TransitionCompleted += BtsStateMachineTransitionCompleted;
           
        }

        private void RemoveEvents()
        {
            // The null checks let this run from an event handler and again from Dispose.
            if (m_device != null && m_device.StateMachine != null)
            {
                m_device.StateMachine.TransitionCompleted -= CpeStateMachineTransitionCompleted;
            }
            if (m_bts != null && m_bts.StateMachine != null)
            {
                m_bts.StateMachine.TransitionCompleted -= BtsStateMachineTransitionCompleted;    
            }
        }

        private void CpeStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            var eventId = (CpeRemoteEventID)e.EventID;
            if (eventId == CpeRemoteEventID.HasBeenDisconnected)
            {
                // Handlers are removed first so a later event cannot queue a second message; the
                // message and the close are marshalled to the UI thread.
                RemoveEvents();
                Dispatch.BeginOnUiThread(() =>
                {
                    MessageBoxViewModel.Show(
                                    GlobalResource.genMsgLinkDisconnectionDetected + Environment.NewLine + GlobalResource.DialogWillBeClosed,
                                    WindowTitle, MessageBoxButton.OK, MessageBoxImage.None);

                    TryClose();
                });
            }
        }

        private void BtsStateMachineTransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            // Follows the same flow as the CPE handler, triggered by a MIB access failure on the
            // base station.
            var eventId = (BtsEventID)e.EventID;
            if (eventId == BtsEventID.MibAccessFailure)
            {
                RemoveEvents();
                Dispatch.BeginOnUiThread(() =>
                {
                    MessageBoxViewModel.Show(
                                    GlobalResource.genMsg_WmuxDeviceUnreachable + Environment.NewLine +
                                        GlobalResource.DialogWillBeClosed,
                                    WindowTitle, MessageBoxButton.OK, MessageBoxImage.None);

                    TryClose();
                });
            }
        }

        #endregion Events

        #region Construction / Destruction
        public SpeedTestViewModel(IBts bts, ICpe cpe = null)
        {
            m_bts = bts;
            // Without a CPE, the base station itself is the target device.
            m_device = (IDevice) cpe ?? m_bts;
            WindowTitle = string.Format("{0} - {1}", WINDOW_NAME, m_device.Name);
            m_deviceMacAddress = m_device.Product.MacAddress ?? string.Empty;

            // display multiplied number by 10
            double value = cpe != null ? cpe.Throughput.CapacityLimit/10000.0 : 0;
            // CapacityLimit is divided by 10000 and, if above 1, rounded up before being
            // multiplied by 10; for example 23000 gives 2.3, then 3, then 30; 8000 gives 0.8, kept
            // as is, then 8; no CPE gives 0.
            if (value > 1)
            {
                value = Math.Ceiling(value);
            }
            _linkCapacityLimit = value*10;
            // The timer is created here but starts only after the device accepts the first
            // evaluation.
            InitTimers();                
            IsEvaluationEnabled=true;

        }

        protected override void OnActivate()
		{
			base.OnActivate();
            // Handlers are added on each activation and removed in Dispose or when an event closes
            // the window.
            AddEvents();			
		}

		// Stop evaluation when user is closing window
		protected override void OnDeactivate(bool close)
		{
            try
            {
                // Stop is sent only when an evaluation was started; any exception is logged so
                // closing continues.
                if (IsEvaluationInProcess)
                    SetStopEvaluation();
            }
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
            // Dispose runs after the stop request because it clears m_bts, which that request
            // uses.
            Dispose();
            base.OnDeactivate(close);
		}

		protected virtual void Dispose()
        {
            RemoveEvents();
            RemoveTimers();
            m_bts = null;
            m_device = null;
            
        }

        #endregion Construction / Destruction

        private void Evaluate()
        {
            // Disables the start command and marks the run active before the request, so a second
            // click cannot send another start.
            IsEvaluationEnabled = false;
            IsEvaluationInProcess = true;
            SetEvaluation();           
        }
    }
}
