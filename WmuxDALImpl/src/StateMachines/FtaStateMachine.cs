/*
 * Drives the application's screen flow as a table of states and event-keyed transitions built on
 * PassiveStateMachine. The constructor creates one State per StateId. InitializeWorkingProcedures
 * then wires each state's events to a target state plus an action that calls back into the owner,
 * and finally starts the machine in the initial state. Entering and leaving the manual-mode state
 * flips a shared IsManualMode flag. Each completed transition is reported to
 * FtaTransitionCompleted subscribers on the UI thread before the base class handles it.
 */
using System;
using WmuxDALCommon;
using WmuxDALIntefaces.Fta;
using WmuxCommonCS;
using System.Diagnostics;
using Caliburn.Micro;
using WmuxDALIntefaces;
using System.Windows.Threading;

namespace WmuxDALImpl.StateMachines
{
    internal class FtaStateMachine : PassiveStateMachine, IFtaStateMachine
    {
        private enum StateId
        {
            InitialState, // id == 0
            UserAppLogIn,
            ProjectInput,
            OrdersViewer,
            OrdersSelection,
            OrderProcessing,
            WorkInManualMode,
            ApplicationStop
        }

        private readonly State _initialState;
        private readonly State _userAppLogIn;
        private readonly State _projectCodeInput;
        private readonly State _ordersViewer;
        private readonly State _ordersSelection;
        private readonly State _orderProcessing;
        private readonly State _workInManualMode;
        private readonly State _applicationStop;

        /// <summary>
        /// The owner receives every transition action; the same object is also assigned to the base
        /// class Manager property.
        /// </summary>
        private readonly IFtaStateMachineOwner _element;

        /// <summary>
        /// Raised with the event id that caused the transition, and always invoked through the UI
        /// dispatcher by OnTransitionCompleted.
        /// </summary>
        public event Action<FtaEventIds> FtaTransitionCompleted;

        public FtaStateMachine(IFtaStateMachineOwner element)
        {
            _element = element;
            Manager = element;

            _initialState = new State((int)StateId.InitialState, EmptyEnter, EmptyExit);
            _userAppLogIn = new State((int)StateId.UserAppLogIn, EmptyEnter, EmptyExit);
            _projectCodeInput = new State((int)StateId.ProjectInput, EmptyEnter, EmptyExit);
            _ordersViewer = new State((int)StateId.OrdersViewer, EmptyEnter, EmptyExit);
            _ordersSelection = new State((int)StateId.OrdersSelection, EmptyEnter, EmptyExit);
            // Only this state has real enter and exit callbacks; every other state uses the empty
            // ones.
            _workInManualMode = new State((int)StateId.WorkInManualMode, ActivateManualMode, DeactivateManualMode);
            _orderProcessing = new State((int)StateId.OrderProcessing, EmptyEnter, EmptyExit);
            _applicationStop = new State((int)StateId.ApplicationStop, EmptyEnter, EmptyExit);

            InitializeWorkingProcedures();
        }

        /// <summary>
        /// Clears the shared manual-mode flag. The service is resolved from the IoC container on
        /// each call rather than stored.
        /// </summary>
        private void DeactivateManualMode()
        {
            IoC.Get<IFtaSharedDataService>().IsManualMode = false;
        }

        private void ActivateManualMode()
        {
            IoC.Get<IFtaSharedDataService>().IsManualMode = true;
        }

        /// <summary>
        /// Each block creates one Transition to a target state, attaches an owner callback as its
        /// action and registers it under an event id in the source state's table.
        /// ApplicationStopped is registered from every state except the stop state itself.
        /// Initialize is called only after all tables are filled, so the initial state starts with
        /// its transitions in place.
        /// </summary>
        private void InitializeWorkingProcedures()
        {
            var currentTransition = new Transition(_userAppLogIn);
            currentTransition.Actions.Add(a => _element.OnUserAppLogInActive());
            _initialState.Transitions.Add((int)FtaEventIds.UserLogedIn, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _initialState.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);

            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _userAppLogIn.Transitions.Add((int)FtaEventIds.PasswordAccepted, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _userAppLogIn.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);


            // From project input, an existing project opens the viewer when no device is connected
            // and order selection when one is; manual mode is reached through a separate event.
            currentTransition = new Transition(_ordersViewer);
            currentTransition.Actions.Add(a => _element.OnViewerModeActive());
            _projectCodeInput.Transitions.Add((int)FtaEventIds.ProjectExistsNoDeviceConnected, currentTransition);

            currentTransition = new Transition(_workInManualMode);
            currentTransition.Actions.Add(a => _element.OnManualModeActive());
            _projectCodeInput.Transitions.Add((int)FtaEventIds.ManualModeSelected, currentTransition);

            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnOrdersSelectionActive());
            _projectCodeInput.Transitions.Add((int)FtaEventIds.ProjectExistsDeviceConnected, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _projectCodeInput.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);


            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnOrdersSelectionActive());
            _ordersViewer.Transitions.Add((int)FtaEventIds.ProjectExistsDeviceConnected, currentTransition);

            // NewProjectEntered moves to order selection, or stays there when already in it, but
            // calls OnOrdersSelectionRecreation instead of OnOrdersSelectionActive.
            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnOrdersSelectionRecreation());
            _ordersViewer.Transitions.Add((int)FtaEventIds.NewProjectEntered, currentTransition);

            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _ordersViewer.Transitions.Add((int)FtaEventIds.ProjectNotExistsNoDeviceConnected, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _ordersViewer.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);


            currentTransition = new Transition(_orderProcessing);
            currentTransition.Actions.Add(a => _element.OnOrderProcessingStarted());
            _ordersSelection.Transitions.Add((int)FtaEventIds.OrderSelected, currentTransition);

            // BackToTaskTable is a self-transition here. Only the callback runs to return to the task
            // table; the state stays the same.
            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnBackToTaskTableActive());
            _ordersSelection.Transitions.Add((int)FtaEventIds.BackToTaskTable, currentTransition);

            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnOrdersSelectionRecreation());
            _ordersSelection.Transitions.Add((int)FtaEventIds.NewProjectEntered, currentTransition);

            currentTransition = new Transition(_ordersViewer);
            currentTransition.Actions.Add(a => _element.OnViewerModeActive());
            _ordersSelection.Transitions.Add((int)FtaEventIds.ProjectExistsNoDeviceConnected, currentTransition);

            // Whether or not a device is connected, a missing project sends order selection back
            // to project input.
            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _ordersSelection.Transitions.Add((int)FtaEventIds.ProjectNotExistsDeviceConnected, currentTransition);

            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _ordersSelection.Transitions.Add((int)FtaEventIds.ProjectNotExistsNoDeviceConnected, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _ordersSelection.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);


            // Order processing can return to project input, go back to order selection through
            // BackToTaskTable with the same callback as the self-transition above, or go to the
            // viewer on ProjectExistsNoDeviceConnected.
            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _orderProcessing.Transitions.Add((int)FtaEventIds.ProjectNotExistsDeviceConnected, currentTransition);

            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _orderProcessing.Transitions.Add((int)FtaEventIds.BackToProjectInput, currentTransition);

            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnBackToTaskTableActive());
            _orderProcessing.Transitions.Add((int)FtaEventIds.BackToTaskTable, currentTransition);

            currentTransition = new Transition(_ordersViewer);
            currentTransition.Actions.Add(a => _element.OnViewerModeActive());
            _orderProcessing.Transitions.Add((int)FtaEventIds.ProjectExistsNoDeviceConnected, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _orderProcessing.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);


            // Manual mode has no transition to the viewer. It returns to project input on either
            // missing-project event or on BackToProjectInput, and goes to order selection when the
            // project exists with a device connected.
            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _workInManualMode.Transitions.Add((int)FtaEventIds.ProjectNotExistsDeviceConnected, currentTransition);

            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _workInManualMode.Transitions.Add((int)FtaEventIds.ProjectNotExistsNoDeviceConnected, currentTransition);

            currentTransition = new Transition(_projectCodeInput);
            currentTransition.Actions.Add(a => _element.OnProjectCodeInputActive());
            _workInManualMode.Transitions.Add((int)FtaEventIds.BackToProjectInput, currentTransition);

            currentTransition = new Transition(_ordersSelection);
            currentTransition.Actions.Add(a => _element.OnOrdersSelectionActive());
            _workInManualMode.Transitions.Add((int)FtaEventIds.ProjectExistsDeviceConnected, currentTransition);

            currentTransition = new Transition(_applicationStop);
            currentTransition.Actions.Add(a => _element.OnApplicationStopped());
            _workInManualMode.Transitions.Add((int)FtaEventIds.ApplicationStopped, currentTransition);


            // After a stop, the only registered way out is a new login, which re-enters the login
            // state with the same callback as from the initial state.
            currentTransition = new Transition(_userAppLogIn);
            currentTransition.Actions.Add(a => _element.OnUserAppLogInActive());
            _applicationStop.Transitions.Add((int)FtaEventIds.UserLogedIn, currentTransition);

            Initialize(_initialState);
        }


        /// <summary>
        /// Copies the event to a local before the null check, and the lambda captures that copy.
        /// The trace and UI dispatch happen only when there is a subscriber, while the base handler
        /// runs in every case.
        /// </summary>
        protected override void OnTransitionCompleted(WmuxCommonCS.TransitionCompletedEventArgs e)
        {
            Action<FtaEventIds> ftaHandler = this.FtaTransitionCompleted;
            if (ftaHandler != null)
            {
                Trace.WriteLine("*******WinTouch State machine Transition Completed****** -->  " + (FtaEventIds)e.EventID);
                // Subscribers run on the UI thread through Dispatch.OnUiThread and receive the
                // event id cast back to FtaEventIds.
                Dispatch.OnUiThread(() => ftaHandler((FtaEventIds)e.EventID));
            }

            base.OnTransitionCompleted(e);
        }

        /// <summary>
        /// These no-op enter and exit callbacks are shared by every state except manual mode.
        /// </summary>
        private void EmptyExit()
        {
        }

        private void EmptyEnter()
        {
        }
       
    }
}
