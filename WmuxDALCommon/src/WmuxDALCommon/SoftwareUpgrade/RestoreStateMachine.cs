/*
 * Runs a file restore as a passive state machine in which each transition calls back into an
 * IRestoreService to start the next step. The constructor builds ten states with empty enter and
 * exit handlers, then wires the transitions and sets Init as the start state. From CheckingFile
 * the run goes either through GettingMetadata and Restoring to Finished, or through DeletingFile,
 * DownloadingFile and ValidatingFile back to GettingMetadata. Finished, ErrorOccured and
 * TimeoutOccured return to Init on Reset.
 */
using LogoFX.Client.StateMachine.Passive;
using LogoFX.Client.StateMachine.Passive.Utils;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class RestoreStateMachine : PassiveStateMachine
    {
        #region Private fields

        /// <summary>
        /// One field per StateId value; InitializeStates uses these instances as transition
        /// targets, so they must be built before it runs.
        /// </summary>
        private readonly State _init;
        private readonly State _checkingFile;
        private readonly State _downloadingFile;
        private readonly State _validatingFile;
        private readonly State _restoring;
        private readonly State _gettingMetadata;
        private readonly State _deletingFile;
        private readonly State _finished;
        private readonly State _errorOccured;
        private readonly State _timeoutOccured;

        private readonly IRestoreService _service;

        #endregion

        public RestoreStateMachine(IRestoreService service)
        {
            _service = service;
            Manager = service;

            // Add all the states of the state machine:
            _init = new State((int) StateId.Init, EmptyEnter, EmptyExit);
            _checkingFile = new State((int) StateId.CheckingFile, EmptyEnter, EmptyExit);
            _downloadingFile = new State((int)StateId.DownloadingFile, EmptyEnter, EmptyExit);
            _validatingFile = new State((int)StateId.ValidatingFile, EmptyEnter, EmptyExit);
            _restoring = new State((int)StateId.Restoring, EmptyEnter, EmptyExit);
            _gettingMetadata = new State((int) StateId.GettingMetadata, EmptyEnter, EmptyExit);
            _deletingFile = new State((int) StateId.DeletingFile, EmptyEnter, EmptyExit);
            _finished = new State((int)StateId.Finished, EmptyEnter, EmptyExit);
            _errorOccured = new State((int) StateId.ErrorOccured, EmptyEnter, EmptyExit);
            _timeoutOccured = new State((int) StateId.Timeout, EmptyEnter, EmptyExit);

            // Initializes all transitions:
            InitializeStates();
        }

        /// <summary>
        /// Each member's integer value becomes the id passed to State; with default numbering Init
        /// is 0 and Timeout is 9.
        /// </summary>
        enum StateId : int
        {
            Init,
            CheckingFile,
            DownloadingFile,
            ValidatingFile,
            Restoring,
            GettingMetadata,
            DeletingFile,
            Finished,
            ErrorOccured,
            Timeout
        }

        /// <summary>
        /// Transitions are keyed by TriggerId cast to int, and a state has a transition only for
        /// the triggers added for it here. Initialize runs last, after every transition exists.
        /// </summary>
        private void InitializeStates()
        {
            _init.Transitions.Add((int)TriggerId.StartCheckingFileFirst,
                new Transition(_checkingFile) { Actions = { a => { _service.OnCheckingFile(); } } });

            _checkingFile.Transitions.Add((int)TriggerId.DeletingFileNeeded,
                new Transition(_deletingFile) { Actions = { a => { _service.OnDeletingFile(); } } });

            _checkingFile.Transitions.Add((int)TriggerId.CheckingFileFinishedOk,
                new Transition(_gettingMetadata) { Actions = { a => { _service.OnGettingMetadata(); } } });

            // An error or timeout while checking stays in CheckingFile and calls
            // OnCheckingFileFailed, so this state has no path to ErrorOccured or TimeoutOccured.
            _checkingFile.Transitions.Add((int) TriggerId.ErrorOccured,
                new Transition(_checkingFile) { Actions = { a => { _service.OnCheckingFileFailed(); } } });

            _checkingFile.Transitions.Add((int) TriggerId.TimeoutOccurred,
                new Transition(_checkingFile) { Actions = { a => { _service.OnCheckingFileFailed(); } } });

            _gettingMetadata.Transitions.Add((int)TriggerId.StartRestoring,
                new Transition(_restoring) { Actions = { a => { _service.OnRestoring(); } } });

            _gettingMetadata.Transitions.Add((int)TriggerId.DeletingFileNeeded,
                new Transition(_deletingFile) { Actions = { a => { _service.OnDeletingFile(); } } });

            // Re-downloading follows deletion; both CheckingFile and GettingMetadata reach this
            // branch through DeletingFileNeeded.
            _deletingFile.Transitions.Add((int) TriggerId.DeletingFileFinishedOk,
                    new Transition(_downloadingFile) {Actions = {a => {_service.OnDownloadingFile();}}});

            // The error and timeout actions are added as method groups, so OnErrorOccured and
            // OnTimeoutOccured receive the transition argument that the lambdas elsewhere ignore.
            _deletingFile.Transitions.Add((int)TriggerId.ErrorOccured,
                new Transition(_errorOccured) {Actions = {_service.OnErrorOccured}});

            _deletingFile.Transitions.Add((int) TriggerId.TimeoutOccurred,
                new Transition(_timeoutOccured) {Actions = {_service.OnTimeoutOccured}});

            _downloadingFile.Transitions.Add((int)TriggerId.ValidatingFileNeeded,
                new Transition(_validatingFile) { Actions = { a => { _service.OnValidatingFile(); } } });

            _downloadingFile.Transitions.Add((int) TriggerId.ErrorOccured,
                new Transition(_errorOccured) {Actions = {_service.OnErrorOccured}});

            _downloadingFile.Transitions.Add((int) TriggerId.TimeoutOccurred,
                new Transition(_timeoutOccured) {Actions = {_service.OnTimeoutOccured}});

            // A validated download reuses the CheckingFileFinishedOk trigger and rejoins the path
            // at GettingMetadata.
            _validatingFile.Transitions.Add((int)TriggerId.CheckingFileFinishedOk,
                new Transition(_gettingMetadata) { Actions = { a => { _service.OnGettingMetadata(); } } });

            _validatingFile.Transitions.Add((int) TriggerId.ErrorOccured,
                new Transition(_errorOccured) {Actions = {_service.OnErrorOccured}});

            _validatingFile.Transitions.Add((int)TriggerId.TimeoutOccurred,
                new Transition(_timeoutOccured){Actions = {_service.OnTimeoutOccured}});

            _restoring.Transitions.Add((int)TriggerId.RestoreFinishedOk,
                new Transition(_finished) { Actions = { a => { _service.OnRestoringFinished(); } } });

            _restoring.Transitions.Add((int)TriggerId.ErrorOccured,
                new Transition(_errorOccured){Actions = {_service.OnErrorOccured}});

            _restoring.Transitions.Add((int)TriggerId.TimeoutOccurred,
                new Transition(_timeoutOccured){Actions = {_service.OnTimeoutOccured}});

            // Only Init has StartCheckingFileFirst, so each terminal state needs Reset before
            // another restore can begin.
            _finished.Transitions.Add((int)TriggerId.Reset,
                new Transition(_init) { Actions = { a => { _service.OnInit(); } } });

            _errorOccured.Transitions.Add((int) TriggerId.Reset,
                new Transition(_init) {Actions = {a => {_service.OnInit();}}});

            _timeoutOccured.Transitions.Add((int) TriggerId.Reset,
                new Transition(_init) {Actions = {a => {_service.OnInit();}}});

            // Set the start state:
            Initialize(_init);
        }

        private void EmptyExit() { }
        private void EmptyEnter() { }
    }
}
