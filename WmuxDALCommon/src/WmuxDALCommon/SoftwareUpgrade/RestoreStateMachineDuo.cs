/*
 * Drives a restore that asks the service for metadata and, when a new file is reported, deletes
 * the old file and downloads the new one. Each transition's action calls one IRestoreService
 * method, so the service does the work while this class only records which step is current. From
 * Init a Success signal starts a metadata read; NoNewFile finishes with OnRestoring, and NewFile
 * leads to deleting and then downloading. A Success signal during deleting, or a DbError signal
 * during downloading, returns to a fresh metadata read. File access errors and timeouts end in
 * their own states, and a ResetSignal brings Finished, error or timeout back to Init.
 */
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class RestoreStateMachineDuo : PassiveStateMachine
    {
        /// <summary>
        /// The numeric values of these members are the state ids passed to State, so each state
        /// gets a distinct int.
        /// </summary>
        private enum StateId
        {
            Init,
            DownloadingFile,
            GettingMetadata,
            DeletingFile,
            Finished,
            ErrorOccured,
            Timeout
        }
        
        private readonly State _init;
        private readonly State _downloadingFile;
        private readonly State _gettingMetadata;
        private readonly State _deletingFile;
        private readonly State _finished;
        private readonly State _errorOccured;
        private readonly State _timeoutOccured;
        /// <summary>
        /// Each transition action calls into this service.
        /// </summary>
        private readonly IRestoreService _service;

        public RestoreStateMachineDuo(IRestoreService service)
            {
            _service = service;
            // The same service object is also handed to the base class as its Manager.
            this.Manager = service;
            // Every state uses the no-op enter and exit handlers below, so all behaviour sits in
            // the transition actions.
            _init = new State((int)StateId.Init, EmptyEnter, EmptyExit);
            _downloadingFile = new State((int)StateId.DownloadingFile, EmptyEnter, EmptyExit);
            _gettingMetadata = new State((int)StateId.GettingMetadata, EmptyEnter, EmptyExit);
            _deletingFile = new State((int)StateId.DeletingFile, EmptyEnter, EmptyExit);
            _finished = new State((int)StateId.Finished, EmptyEnter, EmptyExit);
            _errorOccured = new State((int)StateId.ErrorOccured, EmptyEnter, EmptyExit);
            _timeoutOccured = new State((int)StateId.Timeout, EmptyEnter, EmptyExit);
            // This runs after all seven states exist, because the transitions built there refer to
            // them.
            InitializeStates();
            }

        private void InitializeStates()
            {
            var trSuccess1 = new Transition(_gettingMetadata);
            trSuccess1.Actions.Add(a => _service.OnGettingMetadata());
            _init.Transitions.Add((int)Signals.SignalId.Success, trSuccess1);

            var trSuccess2 = new Transition(_finished);
            trSuccess2.Actions.Add(a => _service.OnRestoring());
            // NoNewFile, not Success, is the signal that ends the metadata step and calls
            // OnRestoring.
            _gettingMetadata.Transitions.Add((int)Signals.SignalId.NoNewFile, trSuccess2);

            var trNewFile1 = new Transition(_deletingFile);
            // OnDeletingFileExt, OnErrorOccured and OnTimeoutOccured are added as method groups,
            // so they get the action's argument, while the lambdas ignore it.
            trNewFile1.Actions.Add(_service.OnDeletingFileExt);
            _gettingMetadata.Transitions.Add((int)Signals.SignalId.NewFile, trNewFile1);

            var trDownloaded = new Transition(_downloadingFile);
            trDownloaded.Actions.Add(t => _service.OnDownloadingFile());
            _deletingFile.Transitions.Add((int)Signals.SignalId.FileDeleted, trDownloaded);

            var trFileDeletedErr = new Transition(_gettingMetadata);
            trFileDeletedErr.Actions.Add(a => _service.OnGettingMetadata());
            // A Success signal here skips the download and goes back to reading metadata.
            _deletingFile.Transitions.Add((int)Signals.SignalId.Success, trFileDeletedErr);

            var trFileDeletedErr2 = new Transition(_errorOccured);
            trFileDeletedErr2.Actions.Add(_service.OnErrorOccured);
            _deletingFile.Transitions.Add((int)Signals.SignalId.FileAccessError, trFileDeletedErr2);

            var trFileDeletedErr3 = new Transition(_timeoutOccured);
            trFileDeletedErr3.Actions.Add(_service.OnTimeoutOccured);
            _deletingFile.Transitions.Add((int)Signals.SignalId.TimeoutDetected, trFileDeletedErr3);

            var trDownloadedErr = new Transition(_gettingMetadata);
            trDownloadedErr.Actions.Add(a => _service.OnGettingMetadata());
            // A DbError signal during download does not end in an error state; it restarts the
            // metadata read.
            _downloadingFile.Transitions.Add((int)Signals.SignalId.DbError, trDownloadedErr);
            
            var trDownloadedErr2 = new Transition(_errorOccured);
            trDownloadedErr2.Actions.Add(_service.OnErrorOccured);
            _downloadingFile.Transitions.Add((int)Signals.SignalId.FileAccessError, trDownloadedErr2);

            var trDownloadedErr3 = new Transition(_timeoutOccured);
            trDownloadedErr3.Actions.Add(_service.OnTimeoutOccured);
            _downloadingFile.Transitions.Add((int)Signals.SignalId.TimeoutDetected, trDownloadedErr3);

            // A reset from Finished goes back to Init; the next Success signal then starts a
            // new metadata read.
            var trReset = new Transition(_init);
            trReset.Actions.Add(t => _service.OnInit());
            _finished.Transitions.Add((int)Signals.SignalId.ResetSignal, trReset);

            // A reset after an error or timeout also goes back to Init, and the service is told
            // OnInit.
            var trResetErr1 = new Transition(_init);
            trResetErr1.Actions.Add(t => _service.OnInit());
            _errorOccured.Transitions.Add((int)Signals.SignalId.ResetSignal, trResetErr1);

            var trResetErr2 = new Transition(_init);
            trResetErr2.Actions.Add(t => _service.OnInit());
            _timeoutOccured.Transitions.Add((int)Signals.SignalId.ResetSignal, trResetErr2);

            // Init is set as the starting state only after every transition has been added.
            Initialize(_init);
            }

        /// <summary>
        /// No state needs exit or enter work, so these bodies stay empty.
        /// </summary>
        private void EmptyExit()
            {
            }

        private void EmptyEnter()
            {
            }
        }
}
