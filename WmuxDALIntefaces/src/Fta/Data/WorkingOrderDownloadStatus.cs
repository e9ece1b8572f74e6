namespace WmuxDALIntefaces.Fta.Data
{
  /// <summary>
  /// The outcome of fetching working orders from the server.
  /// </summary>
  public enum WorkingOrderDownloadStatus
  {
    Unknown,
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
    MobileNetworkNotConnected,
    NoMatchingCriterion,
    ServerInternalProblem,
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
    // The answers as 009's HTTP helper names them (200: the orders file came; 304: not modified since
    // the last update stamp), read by the controller and 022 under the names above.
    Success = WorkingOrderRetrived,
    Sucess = WorkingOrderRetrived,
    LastUpdateStamp = ContentNotModified,
  }
}
