/*
 * Drives a software-change job for an ISwChangeService as a table of transitions between thirteen
 * states, each identified by a StateId value. The constructor builds every State with no-op enter
 * and exit hooks. InitializeStates then fills each state's Transitions with entries that map an
 * event code to a target state plus an action that calls back into the service, and passes the
 * start state to Initialize. A backup run goes Init, Backuping, UploadingFile,
 * DownloadingBackupFile, DeletingFile, DownloadingFile, ValidatingFile, Upgrading, Finished. A
 * check run enters through CheckingFile and ComparingPackage and joins that path at Upgrading or
 * DeletingFile, and Finished, ErrorOccured and Timeout each lead back to Init only on ReInit.
 */
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
	public class SwChangeStateMachine : PassiveStateMachine
	{
	    /// <summary>
	    /// The integer values become the State ids. Only Init and CheckingFile are explicit, so the
	    /// rest count up in declaration order, from UploadingFile 2 through Timeout 12. This enum
	    /// is separate from PassiveStateMachine.Event, so StateId.Timeout (a state) and
	    /// Event.Timeout (a trigger) name different things and need not share a number.
	    /// </summary>
	    private enum StateId
	    {
	        Init = 0,
            CheckingFile = 1,
            UploadingFile,
            DownloadingFile,
            DownloadingBackupFile,
            ValidatingFile,
            Upgrading,
            ComparingPackage,
            Backuping,
            DeletingFile,
            Finished,
            ErrorOccured,
            Timeout
	    }

	    /// <summary>
	    /// Each field holds the single State instance for its id. Transitions store these instances
	    /// as targets, so each field must be assigned before InitializeStates links to it.
	    /// </summary>
	    private readonly State _init;
	    private readonly State _checkingFile;
	    private readonly State _uploadingFile;
	    private readonly State _downloadingFile;
	    private readonly State _validatingFile;
	    private readonly State _upgrading;
	    private readonly State _comparingPackage;
	    private readonly State _backuping;
	    private readonly State _deletingFile;
	    private readonly State _downloadingBackupFile;
	    private readonly State _finished;
	    private readonly State _errorOccured;
        private readonly State _timeoutOccured;

        /// <summary>
        /// Target of the transition actions; each action registered below calls exactly one method
        /// on it.
        /// </summary>
        private readonly ISwChangeService _service;

		public SwChangeStateMachine(ISwChangeService service)
		{
		    _service = service;
		    // The same service object is also handed to the base class through Manager; the field
		    // above keeps it typed as ISwChangeService for use inside the actions.
		    Manager = service;
            // Every state gets the same empty EmptyEnter/EmptyExit hooks, so all work on a state
            // change happens in the transition actions added in InitializeStates.
            _init = new State((int)StateId.Init, EmptyEnter, EmptyExit);
            _checkingFile = new State((int)StateId.CheckingFile, EmptyEnter, EmptyExit);
            _uploadingFile = new State((int)StateId.UploadingFile, EmptyEnter, EmptyExit);
            _downloadingFile = new State((int)StateId.DownloadingFile, EmptyEnter, EmptyExit);
            _validatingFile = new State((int)StateId.ValidatingFile, EmptyEnter, EmptyExit);
            _upgrading = new State((int)StateId.Upgrading, EmptyEnter, EmptyExit);
            _comparingPackage = new State((int)StateId.ComparingPackage, EmptyEnter, EmptyExit);
            _backuping = new State((int)StateId.Backuping, EmptyEnter, EmptyExit);
            _deletingFile = new State((int)StateId.DeletingFile, EmptyEnter, EmptyExit);
            _finished = new State((int)StateId.Finished, EmptyEnter, EmptyExit);
            _errorOccured = new State((int)StateId.ErrorOccured, EmptyEnter, EmptyExit);
            _downloadingBackupFile = new State((int)StateId.DownloadingBackupFile, EmptyEnter, EmptyExit);
            _timeoutOccured = new State((int)StateId.Timeout, EmptyEnter, EmptyExit);
            // Must come after every State field is assigned, because each Transition captures its
            // target from a field at the moment it is built; a field assigned later would still be
            // null when passed as a target.
            InitializeStates();
		}

	    /// <summary>
	    /// Registers, per state, the events it accepts and where each one leads. Initialize(_init)
	    /// is the last step, so the start state is handed over only after the whole table exists.
	    /// </summary>
	    private void InitializeStates()
	    {
	        // INIT ACTIONS
            _init.Transitions.Add((int)PassiveStateMachine.Event.CheckFile,
                new Transition(_checkingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // From Init, CheckFile starts the check path and Backup (next
                                    // entry) starts the backup path; these are the only two
                                    // transitions out of Init.
                                    _service.OnCheckingFile();
	                            })
	                        }
                    });
            _init.Transitions.Add((int)PassiveStateMachine.Event.Backup,
                new Transition(_backuping)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnBackuping();
	                            })
	                        }
                    });
            
	        // CHECKING FILE ACTIONS
            _checkingFile.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_deletingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // A failed or timed-out check does not go to ErrorOccured:
                                    // both Fail and Timeout lead to DeletingFile with
                                    // OnDeletingFile, so the job continues with a delete, a fresh
                                    // download and validation.
                                    _service.OnDeletingFile();
	                            })
	                        }
                    });
            _checkingFile.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_deletingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnDeletingFile();
	                            })
	                        }
                    });
            // From CheckingFile, ComparePackage moves to ComparingPackage, where the comparison
            // result chooses the next state.
            _checkingFile.Transitions.Add((int)PassiveStateMachine.Event.ComparePackage,
                new Transition(_comparingPackage)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnComparingPackage();
	                            })
	                        }
                    });
            // UPLOADING FILE ACTIONS
            _uploadingFile.Transitions.Add((int)PassiveStateMachine.Event.Success,
                new Transition(_downloadingBackupFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // Success after the upload leads to DownloadingBackupFile,
                                    // while UploadedPackageExists goes straight to Finished; both
                                    // transitions call the same OnUploadingFinished.
                                    _service.OnUploadingFinished();
	                            })
	                        }
                    });
            _uploadingFile.Transitions.Add((int)PassiveStateMachine.Event.UploadedPackageExists,
                new Transition(_finished)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnUploadingFinished();
	                            })
	                        }
                    });
            // Fail and Timeout actions are added as method groups rather than lambdas, so
            // OnErrorOccured and OnTimeoutOccured must match the action delegate's signature and
            // receive its argument, which the lambda actions ignore. Fail leads to ErrorOccured
            // and Timeout to the Timeout state, here and in every later state that registers them.
            _uploadingFile.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_errorOccured)
                    {
                        Actions = { _service.OnErrorOccured }
                    });
            _uploadingFile.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_timeoutOccured)
                    {
                        Actions = { _service.OnTimeoutOccured }
                    });
            // DOWNLOADING FILE ACTIONS
            _downloadingFile.Transitions.Add((int)PassiveStateMachine.Event.Success,
                new Transition(_validatingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // DownloadingFile's Success is the only transition into
                                    // ValidatingFile.
                                    _service.OnValidatingFile();
	                            })
	                        }
                    });
            _downloadingFile.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_errorOccured)
                    {
                        Actions = { _service.OnErrorOccured }
                    });
            _downloadingFile.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_timeoutOccured)
                    {
                        Actions = { _service.OnTimeoutOccured }
                    });
            // VALIDATING FILE ACTIONS
            _validatingFile.Transitions.Add((int)PassiveStateMachine.Event.ComparePackage,
                new Transition(_upgrading)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // ComparePackage leads somewhere else here than from
                                    // CheckingFile: from ValidatingFile it goes directly to
                                    // Upgrading and calls OnUpgrading.
                                    _service.OnUpgrading();
	                            })
	                        }
                    });
            _validatingFile.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_errorOccured)
                    {
                        Actions = { _service.OnErrorOccured }
                    });
            _validatingFile.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_timeoutOccured)
                    {
                        Actions = { _service.OnTimeoutOccured }
                    });
            // UpgradingNotWaitForReset ends at Finished with OnUpgradingFinishedNoReset without
            // passing through Upgrading; ComparingPackage registers the same shortcut.
            _validatingFile.Transitions.Add((int)PassiveStateMachine.Event.UpgradingNotWaitForReset,
                new Transition(_finished)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnUpgradingFinishedNoReset();
	                            })
	                        }
                    });

            // UPGRADING ACTIONS
            _upgrading.Transitions.Add((int)PassiveStateMachine.Event.UpgradeFinished,
                new Transition(_finished)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // Apart from Fail and Timeout, UpgradeFinished is the only
                                    // event Upgrading accepts, and it calls OnUpgradingFinished on
                                    // the way to Finished.
                                    _service.OnUpgradingFinished();
	                            })
	                        }
                    });
            _upgrading.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_errorOccured)
                    {
                        Actions = { _service.OnErrorOccured }
                    });
            _upgrading.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_timeoutOccured)
                    {
                        Actions = { _service.OnTimeoutOccured }
                    });
            
	        // FINISHED ACTIONS
            _finished.Transitions.Add((int) PassiveStateMachine.Event.ReInit,
                new Transition(_init)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // ReInit is the only event registered for Finished,
                                    // ErrorOccured and Timeout, so a new CheckFile or Backup is
                                    // accepted only after ReInit has taken the machine back to
                                    // Init and OnInit has been called.
                                    _service.OnInit();
	                            })
	                        }
                    });
            // ERROR ACTIONS
            _errorOccured.Transitions.Add((int)PassiveStateMachine.Event.ReInit,
                new Transition(_init)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnInit();
	                            })
	                        }
                    });
            // TIMEOUT ACTIONS
            _timeoutOccured.Transitions.Add((int)PassiveStateMachine.Event.ReInit,
                new Transition(_init)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnInit();
	                            })
	                        }
                    });
            // BACKUPING ACTIONS
            _backuping.Transitions.Add((int)PassiveStateMachine.Event.BackupFinished,
                new Transition(_uploadingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // BackupFinished is the only transition into UploadingFile, so
                                    // an upload always follows a finished backup.
                                    _service.OnUploadingFile();
	                            })
	                        }
                    });
            _backuping.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_errorOccured)
                    {
                        Actions = { _service.OnErrorOccured }
                    });
            _backuping.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_timeoutOccured)
                    {
                        Actions = { _service.OnTimeoutOccured }
                    });
            // DOWNLOADING BACKUP FILE ACTIONS
            _downloadingBackupFile.Transitions.Add((int)PassiveStateMachine.Event.DownloadingFinished,
                new Transition(_deletingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // DownloadingFinished is the only event registered for
                                    // DownloadingBackupFile; it leads to DeletingFile and calls
                                    // DownloadingBackupFinished.
                                    _service.DownloadingBackupFinished();
	                            })
	                        }
                    });
            // DELETING FILE ACTIONS
            _deletingFile.Transitions.Add((int)PassiveStateMachine.Event.DeleteFinished,
                new Transition(_downloadingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // A successful delete leads to DownloadingFile. Each route
                                    // into DeletingFile (a failed or timed-out check, a different
                                    // package, a finished backup download) therefore continues
                                    // with a fresh download unless Fail or Timeout is fired.
                                    _service.OnDownloadingFile();
	                            })
	                        }
                    });
            _deletingFile.Transitions.Add((int)PassiveStateMachine.Event.Fail,
                new Transition(_errorOccured)
                    {
                        Actions = { _service.OnErrorOccured }
                    });
            _deletingFile.Transitions.Add((int)PassiveStateMachine.Event.Timeout,
                new Transition(_timeoutOccured)
                    {
                        Actions = { _service.OnTimeoutOccured }
                    });
            //COMPARING PACKAGE
            _comparingPackage.Transitions.Add((int)PassiveStateMachine.Event.UploadedPackageSame,
                new Transition(_upgrading)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    // The comparison result picks the route. A matching uploaded
                                    // package goes directly to Upgrading without a new download, a
                                    // different one goes to DeletingFile, and
                                    // UpgradingNotWaitForReset ends at Finished.
                                    _service.OnUpgrading();
	                            })
	                        }
                    });
            _comparingPackage.Transitions.Add((int)PassiveStateMachine.Event.UploadedPackageNotSame,
                new Transition(_deletingFile)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnDeletingFile();
	                            })
	                        }
                    });
            _comparingPackage.Transitions.Add((int)PassiveStateMachine.Event.UpgradingNotWaitForReset,
                new Transition(_finished)
                    {
                        Actions =
	                        {
	                            (a =>
	                            {
                                    _service.OnUpgradingFinishedNoReset();
	                            })
	                        }
                    });
            // Passes _init as the initial state only after every transition above has been added.
            Initialize(_init);
        }

	    /// <summary>
	    /// No-op callbacks given to every state as its enter and exit hooks.
	    /// </summary>
	    private void EmptyExit() 
        { }
        private void EmptyEnter()
        { }
	}
}
