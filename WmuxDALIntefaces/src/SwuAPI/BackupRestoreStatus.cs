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
    RestoreCompletedWithReset,

    // Names of the converters (008 UpgradeStateToMessageConverter).
    BackupFailedValidationData = BackupFailedDueToValidation,
    RestoreFailedValidationData = RestoreFailedDueToValidation,
    RestoreInvalidRelease = RestoreFailedDueToInvalidRestoreRelease,
    RestoreFileCorrupted = RestoreFailedDueToCorruptedFile,
    RestoreIncorrectConfiguration = RestoreConfigurationError,
    RestoreFileDoesNotBelong = RestoreFileNotBelong,
    RestoreIncorrectBandID = RestoreFailedDueToErrorBandIds,
    RestoreSuccessAndReset = RestoreCompletedWithReset,
    /// <summary>The backup did not end in time.</summary>
    BackupTimeout,
    /// <summary>Nothing was done; no message.</summary>
    Bypass,
    // Names of 006's restore dialogs: a rollback's end, and a restore that needs a reset (then
    // triggered by the dialog) or has had it.
    RollBackFinished = RollbackFinished,
    RollBackFailed = RollbackFailed,
    RestoreSuccessfulResetNeeded = Bypass + 1,
    RestoreSuccessfulResetTriggered = RestoreCompletedWithReset
  }
}
