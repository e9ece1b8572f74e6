namespace WmuxDALIntefaces.SwuAPI
{
  /// <summary>
  /// Members were added over time without grouping, so some failure values come after the success
  /// values.
  /// </summary>
  public enum BackupRestoreStatus
  {
    None,
    InitialStatus,

    RestoreFailed,
    RestoreFailedDueToInvalidRestoreRelease,
    RestoreFailedDueToValidation,
    RestoreFailedDueToErrorBandIds,
    RestoreCompleted,

    BackupCompleted,
    BackupFailed,
    BackupFailedDueToValidation,
    RestoreFailedDueToCorruptedFile,
    RestoreConfigurationError,
    RestoreFileNotBelong,
    RollbackFinished,
    RollbackFailed,
    RestoreStoppedByUser,
    RestoreCompletedWithReset
  }
}
