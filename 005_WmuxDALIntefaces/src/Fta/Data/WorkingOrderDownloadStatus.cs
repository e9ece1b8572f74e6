namespace WmuxDALIntefaces.Fta.Data
{
  /// <summary>
  /// The outcome of fetching working orders from the server.
  /// </summary>
  public enum WorkingOrderDownloadStatus
  {
    Unknown,
    Success,
    NoConnectionToServer,
    ProjectNotFound,
    NoOrdersAvailable,
    InternalError,
    LocalCopy,
    SameOrders,
    UpgradeRequired,
    ServerError,
    CannotReachHost,
    ConnectionFailed,
    ContentNotModified,
    IncorrectFile,
    IncorrectProjectIdFound,
    LastUpdateStamp,
    MobileNetworkNotConnected,
    NoMatchingCriterion,
    ServerInternalProblem,
    Sucess,
    UnknownError,
    WifiNetworkNotConnected,
    WorkingOrderRetrived,
    // 022's names for the messages it shows.
    UploadSuccess,
    ProjectNotExist = IncorrectProjectIdFound,
    ProjectHasNoOrders = NoMatchingCriterion,
    ConfigNotchanged = ContentNotModified,
    SoftwareUgradeInProgress = UpgradeRequired,
    CommunicationProblem = ConnectionFailed,
  }
}
