// Event ids of the two restore state machines (RestoreStateMachine: TriggerId,
// RestoreStateMachineDuo: Signals.SignalId). RestoreService(Duo) and SwuDeviceUlcBase send them
// as SwuUlcEventIds (SwChangeServiceBase.SendEvent), so each id is the number of the event that
// leads to it; the flows are read from the services (which event each step sends when).
using WmuxDALIntefaces;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public enum TriggerId
    {
        /// <summary>ValidateRestoreData (DownloadMetadataFile): the unit checks its restore file.</summary>
        StartCheckingFileFirst = SwuUlcEventIds.DownloadMetadataFile,
        /// <summary>The unit's file passed its check (FileValidated).</summary>
        CheckingFileFinishedOk = SwuUlcEventIds.FileValidated,
        /// <summary>RestoreData with a file (Restore): delete the unit's file, then send the new one.</summary>
        DeletingFileNeeded = SwuUlcEventIds.Restore,
        /// <summary>RestoreData without a file (Select): restore from the unit's file.</summary>
        StartRestoring = SwuUlcEventIds.Select,
        /// <summary>The delete poll ended well (UPGRADING_SUCCEEDED).</summary>
        DeletingFileFinishedOk = SwuUlcEventIds.UPGRADING_SUCCEEDED,
        /// <summary>The file reached the unit (TransferingFinished, FILE_TRANSFER_SUCCEEDED).</summary>
        ValidatingFileNeeded = SwuUlcEventIds.TransferingFinished,
        /// <summary>The unit waits for its reset after the restore (COMMAND_SENT).</summary>
        RestoreFinishedOk = SwuUlcEventIds.COMMAND_SENT,
        ErrorOccured = SwuUlcEventIds.Error,
        TimeoutOccurred = SwuUlcEventIds.Timeout,
        Reset = SwuUlcEventIds.Restrat
    }

    public static class Signals
    {
        public enum SignalId
        {
            /// <summary>GetRestoreMetadata (GetMetadata), or a cancel's delete done (FileValidated).</summary>
            Success = SwuUlcEventIds.GetMetadata,
            /// <summary>RestoreData without a file (Select).</summary>
            NoNewFile = SwuUlcEventIds.Select,
            /// <summary>RestoreData with a file, or its cancel (Restore).</summary>
            NewFile = SwuUlcEventIds.Restore,
            /// <summary>The delete poll ended well (UPGRADING_SUCCEEDED).</summary>
            FileDeleted = SwuUlcEventIds.UPGRADING_SUCCEEDED,
            /// <summary>The unit took and checked the file (TransferingFinished): read its metadata again.</summary>
            DbError = SwuUlcEventIds.TransferingFinished,
            FileAccessError = SwuUlcEventIds.Error,
            TimeoutDetected = SwuUlcEventIds.Timeout,
            ResetSignal = SwuUlcEventIds.Restrat
        }
    }
}
