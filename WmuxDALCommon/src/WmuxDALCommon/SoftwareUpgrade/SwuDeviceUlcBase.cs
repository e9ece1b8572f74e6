/*
 * Drives software upgrade, backup and restore of an SNMP-managed ULC device through one change
 * service held in _changeService. Each entry point replaces that state machine with a new upgrade,
 * backup or restore service and then advances it with SendEvent or a direct step call. SNMP
 * responses arrive in UpdateInternalData and are routed by query stage: status values feed the
 * service's UlcDeviceSwuStatus, errors go to DescriptionStatus and the error handler, and metadata
 * goes to the pending callback. Results come back through ProccessFinished, BackupFinished,
 * BackupRestoreProccessFinished and RestoreValidationFinished, which pass them to the stored
 * callbacks. When a device uses FTP, an FTPS server is started first and restore continues in its
 * callback; finishing a backup or restore stops the server and disposes the service.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon.Services;
using WmuxDALCommon.Utilites;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using ZalmeRio.Ftps;
using GlobalResource = WmuxCommonCS.GlobalResource;

namespace WmuxDALCommon.SoftwareUpgrade
{
    public class SwuDeviceUlcBase : SwuSnmpBasedDeviceBase, ISwuDeviceUlc, ILinuxBackupRestore
    {
        #region Fields

        private bool _isAccessable;
        public IVxWorksRestorable DeviceDataForRestore { get; protected set; }

        /// <summary>
        /// ProccessFinished invokes this callback. StartUpgrade and StartBackup set it, and
        /// ClearSwuData clears it.
        /// </summary>
        protected Action<ISwuDeviceUlc> _swuFinishedAction;

        /// <summary>
        /// Set only when StartUpgrade runs with a backup. An upgrade without a backup leaves the
        /// earlier value in place until ClearSwuData removes it.
        /// </summary>
        private Action<ISwuDeviceUlc> _swuBackupFinishedAction;

        /// <summary>
        /// Read from CpeLinkStateDirect in UpdateAgentVersionValues.
        /// </summary>
        protected BLConsts.eCpeStates _linkState;

        /// <summary>
        /// The active state machine, replaced by each upgrade, backup, validation or restore start.
        /// CancelRestore, ContinueUpgrade and the status and metadata handlers use it and need it
        /// to be set.
        /// </summary>
        protected SwChangeServiceBase _changeService;

        private bool _ulcInDirectSupported;

        /// <summary>
        /// Result callback for restore, validation and backup reporting. Each restore or validation
        /// entry point overwrites it, so only the latest caller is told.
        /// </summary>
        private Action<bool, string> _callbackAction;

        /// <summary>
        /// Obtained lazily from IoC in StartFtpServer. Cleanup stops the server but keeps the
        /// reference.
        /// </summary>
        private FtpsServerWrapper _ftpsServer;

        /// <summary>
        /// The local backup file chosen in RestoreData; StartProcess either uploads it or hands it
        /// to the restore service.
        /// </summary>
        private string _backupFilePath;


        /// <summary>
        /// The web interface protocol, read from WebProtocol in UpdateAgentVersionValues; it gates
        /// HttpsSupported.
        /// </summary>
        private GlobalConsts.eWISupportState _httpState;
        public GlobalConsts.eWISupportState HttpState
        {
            get { return _httpState; }
        }
        /// <summary>
        /// HttpsSupported requires the HTTPS capability,
        /// and to start HTTPS upload, device's WebInterface MUST be set to HTTPS or both protocols.
        /// </summary>
        public bool HttpsSupported
        {
            get
            {
                return SwCapabilitiesFeatures != null &&
                       SwCapabilitiesFeatures.ContainsKey(SwFeature.HttpsAuth) &&
                       SwCapabilitiesFeatures[SwFeature.HttpsAuth].IsSupported() &&

                       (_httpState == GlobalConsts.eWISupportState.Https ||
                        _httpState == GlobalConsts.eWISupportState.Both);
            }
        }

        /// <summary>
        /// True for the BCM56853 CPU, the same test the HbsUlc subclass uses for IsDuoDevice.
        /// </summary>
        public bool ForceFtpUsageForSwu
        {
            get { return CpuType == GlobalConsts.eCPUId.ULC_CPU_BCM56853; }
        }

        /// <summary>
        /// Indicates if device supports strict HTTPS
        /// </summary>
        private GlobalConsts.StrictHttpsSupportStates _strictHttpsSupportState;

        /// <summary>
        /// Every set raises a property change, so bound views follow it; the constructor sets it to
        /// true.
        /// </summary>
        public override bool IsAccessible
        {
            get { return _isAccessable; }
            protected set
            {
                _isAccessable = value;
                NotifyOfPropertyChange(() => IsAccessible);
            }
        }

        public BLConsts.MobilityTypes MobilityType { get; private set; }

        public int HsuId { get; private set; }

        public long PackageSizeInBytes { get; set; }

        public string PackageId { get; set; }

        /// <summary>
        /// Full Path to device in repository
        /// </summary>
        public string RemoteFilePath { get; set; }

        /// <summary>
        /// Action to get error from device
        /// </summary>
        protected Action<string> _swuErrorHandler;

        /// <summary>
        /// Action to get error from device
        /// </summary>
        public Action<string> SwuErrorHandler
        {
            get
            {
                return _swuErrorHandler;
            }
            set
            {
                _swuErrorHandler = value;
            }
        }

        #endregion

        #region Restore/Backup

        /// <summary>
        ///     Callback of finished backup process.
        /// </summary>
        public void BackupRestoreProccessFinished(bool succeed, string errMsg)
        {
            // Backup services take this branch, and every other service, restore services
            // included, takes the restore branch.
            if (_changeService is BackupService)
            {
                GlobalMethods.Log("Backup form ULC finished successfully? " + succeed.ToString() + ", " + errMsg, false);
                if (succeed)
                {
                    var swuSettings = IoC.Get<ISwuSettings>();
                    var ftpFileTransferring = swuSettings.FtpFileTransferring.GetValueOrDefault();
                    // When FTP is used, success also requires downloading the service's
                    // BackupFileName from the FTP server to RemoteFilePath. A failed download
                    // turns success into failure with its own message.
                    if (BLMethods.UseFtpForDevice(this, ftpFileTransferring))
                        succeed =
                            FtpHelperMethods.DownloadBackupFromFtpServer(((BackupService) _changeService).BackupFileName, RemoteFilePath);

                    if (!succeed)
                        errMsg = "Failed to download backup file.";
                }

                // The callback runs before cleanup, so the FTPS server is still running and the
                // service is not yet disposed while it executes.
                if (_callbackAction != null)
                    _callbackAction(succeed, errMsg);
                // Free resources on finish of backup
                CleanUpAfterFinish();
            }
            else
            {
                // IsFinishedSuccessfully is set true only here and is not cleared on failure.
                if (succeed)
                    IsFinishedSuccessfully = true;
                GlobalMethods.Log("Restore finished successfully? " + succeed.ToString() + ", " + errMsg, false);
                if (_callbackAction != null)
                    _callbackAction(succeed, errMsg);
                // Free resources on finish of restore
                CleanUpAfterFinish();
            }
        }

        /// <summary>
        ///     Starts restore process and gets Metadata.
        /// </summary>
        public void ValidateRestoreData(string filePath, Action<bool, string> callbackAction)
        {
            // Validation (like GetRestoreMetadata) creates a new service, so a service left by an
            // earlier run is not reused, and the restore that follows shares its state machine.
            _changeService = GetChangeService();

            GlobalMethods.Log("Restore validation Started", false);
            _callbackAction = callbackAction;
            _changeService.SendEvent(SwuUlcEventIds.DownloadMetadataFile);
        }

        /// <summary>
        /// Like validation, this starts from a fresh restore service, but the first event here is
        /// GetMetadata.
        /// </summary>
        public void GetRestoreMetadata(Action<bool, string> callbackAction)
        {
            _changeService = GetChangeService();

            GlobalMethods.Log("Enter to GetRestoreMetadata", false);

            _callbackAction = callbackAction;
            _changeService.SendEvent(SwuUlcEventIds.GetMetadata);
        }

        /// <summary>
        /// Needs a service from an earlier validation, metadata or restore call, because the cancel
        /// is sent as the Restore event with the "cancel" argument. IsCancel is not reset here.
        /// </summary>
        public void CancelRestore(Action<bool, string> callbackAction)
        {
            GlobalMethods.Log("Enter to CancelRestore", false);

            IsCancel = true;
            _callbackAction = callbackAction;
            _changeService.SendEvent(SwuUlcEventIds.Restore, "cancel");
        }

        public bool IsCancel { get; set; }

        /// <summary>
        ///     Callback of finished restore validation process.
        /// </summary>
        public void RestoreValidationFinished(bool succeed, string errMsgOrMetadata)
        {
            // Only forwards the outcome and does no cleanup, so the service and the FTPS server
            // remain available for RestoreData.
            GlobalMethods.Log("Restore validation finished successfully? " + succeed.ToString() + ", " + errMsgOrMetadata, false);
            if (_callbackAction != null)
                _callbackAction(succeed, errMsgOrMetadata);
        }

        /// <summary>
        ///     Starts restore process and sends Metadata file file to device.
        /// </summary>
        public void RestoreData(Action<bool, string> callbackAction,
            string filePath, bool preserveIp)
        {
            GlobalMethods.Log("Restore Started", false);
            _callbackAction = callbackAction;
            // Reuses the service left by ValidateRestoreData or GetRestoreMetadata so the restore
            // continues its state; otherwise a new service is created. The cast that follows
            // requires the service to be a RestoreService.
            if (!(_changeService is RestoreService))
                _changeService = GetChangeService();
            ((RestoreService) _changeService).PreserveIp = preserveIp;
            // With full backup and restore, a file always goes through the FTPS server. A null
            // path means there is no file to send, and SetReset is called instead.
            if (FullBackupRestoreSupported)
            {
                if (filePath == null)
                {
                    SetReset();
                    return;
                }

                _backupFilePath = filePath;
                StartFtpServer();
                return;
            }

            // Without full support, a null path sends Select. Otherwise FTP is used only when the
            // settings and the device call for it, and else StartProcess runs at once.
            if (filePath == null)
            {
                _changeService.SendEvent(SwuUlcEventIds.Select);
                return;
            }

            _backupFilePath = filePath;

            var swuSettings = IoC.Get<ISwuSettings>();
            var ftpFileTransferring = swuSettings.FtpFileTransferring.GetValueOrDefault();
            if (BLMethods.UseFtpForDevice(this, ftpFileTransferring))
            {
                StartFtpServer();
                return;
            }

            StartProcess();
        }

        public virtual bool FullBackupRestoreSupported
        {
            get
            {
                // Needs both the version flag of an ISupportMp support object and two-step reset;
                // any other support type gives false.
                var supportMp = m_support as ISupportMp;
                return supportMp != null && supportMp.FullBackupRestoreSupportedByVer 
                    && TwoStepResetSupported;
            }
        }

        private void FullRestoreDuo()
        {
            StartFtpServer();
            var service = _changeService as RestoreService;
            if (service != null) service.OnDeletingFile();
        }

        /// <summary>
        /// Stops the FTPS server if one was created and disposes the service; both fields keep
        /// their references.
        /// </summary>
        protected void CleanUpAfterFinish()
        {
            if (_ftpsServer != null)
            {
                _ftpsServer.StopServer();
            }
            if (_changeService != null)
                 _changeService.Dispose();
        }

        #endregion

        #region HELPER METHODS

        /// <summary>
        /// Creates relevant change service.
        /// </summary>
        /// <returns></returns>
        private SwChangeServiceBase GetChangeService()
        {
            // Restore and backup both pick the Duo variant exactly when FullBackupRestoreSupported
            // is true, so both flows use the same kind of service for a device.
            if (!FullBackupRestoreSupported)
                return new RestoreService(this);

            return new RestoreServiceDuo(this);
        }

        /// <summary>
        /// In case device needs Ftp- starts server
        /// </summary>
        private void StartFtpServer()
        {
            // A running server is reused. In that case the callback is invoked synchronously with
            // success, so StartProcess runs before this method returns.
            if (_ftpsServer == null)
                _ftpsServer = IoC.Get<FtpsServerWrapper>();
            if (!_ftpsServer.IsRunning)
            {
                // FtpSecurityHelper supplies the password, and the server reports start-up through
                // StartFtpsCallback.
                string password = FtpSecurityHelper.GetPassword(true);
                _ftpsServer.StartServer(StartFtpsCallback, "swu_and_backup", password);
                GlobalMethods.Log("FTP Server Started", false);
            }
            else
            {
                StartFtpsCallback(true, null);
                GlobalMethods.Log("FTPS Callback Started", false);
            }
                
        }

        /// <summary>
        /// On success the restore continues with StartProcess, and on failure a port or firewall
        /// problem is reported. Subclasses may override this step.
        /// </summary>
        protected virtual void StartFtpsCallback(bool succeed, string errMsg)
        {
            if (succeed)
            {
                StartProcess();
            }
            else
            {
                FtpProblemMsg();
            }
        }

        /// <summary>
        /// Only informs the pending callback and leaves the service unchanged.
        /// </summary>
        protected void FtpProblemMsg()
        {
            GlobalMethods.Log("StartFtpsCallback: can not start ftp server", false);
            if (_callbackAction != null)
                _callbackAction(false, GlobalResource.FtpFailedPortOrFirewall);
        }

        /// <summary>
        /// Continues restore process after Ftp server is started; in case device does not use Ftp- continues anyway
        /// </summary>
        private void StartProcess()
        {
            // Restore services upload or receive the backup file and then get Restore; any other
            // service only gets DownloadFile.
            if (_changeService is RestoreService)// RestoreBasic, RestoreDuo
            {
                var swuSettings = IoC.Get<ISwuSettings>();
                var ftpFileTransferring = swuSettings.FtpFileTransferring.GetValueOrDefault();
                if (BLMethods.UseFtpForDevice(this, ftpFileTransferring))
                {
                    long packageSizeInBytes;
                    // The uploaded size is passed to the service before Restore is sent. An upload
                    // failure reports "Failed to upload package" and sends no event.
                    if(FtpHelperMethods.UploadPackageToFtpServer(_backupFilePath, out packageSizeInBytes))
                    {
                        (_changeService as RestoreService).PackageSizeInBytes = packageSizeInBytes;
                        _changeService.SendEvent(SwuUlcEventIds.Restore);
                    }
                    else
                    {
                        GlobalMethods.Log("StartFtpsCallback: can not upload package to ftp server", false);
                        if (_callbackAction != null)
                            _callbackAction(false, "Failed to upload package");
                    }
                }
                else
                {
                    (_changeService as RestoreService).BackupFileName = _backupFilePath;
                    // Without FTP, the service receives the local path instead of a size.
                    _changeService.SendEvent(SwuUlcEventIds.Restore);
                }
            }
            else
            {
                _changeService.SendEvent(SwuUlcEventIds.DownloadFile);
            }
        }


        #endregion

        public bool UlcInDirectSupported
        {
            get
            {
                return _ulcInDirectSupported;
            }
            protected set
            {
                _ulcInDirectSupported = value;
                NotifyOfPropertyChange(() => UlcInDirectSupported);
            }
        }


        public SwuDeviceUlcBase(IBLService snmpService, string ipAddress, string community,
                                string snmpUserName, string snmpPassword, string sessionId,
                                GlobalConsts.eCommunityType communityType)
            : base(snmpService, ipAddress, community, snmpUserName, snmpPassword, sessionId, communityType)
        {
            // Create product object
            m_productObj = new ProductDataCpe();
            // ULC devices are treated as reached indirectly and start out accessible.
            ActualConnectMode = GlobalConsts.ActualConnectMode.Indirect;
            IsAccessible = true;
        }
        protected override object GetResponseDataObject(
            BLConsts.eMPBLInterrupts dataType)
        {
            object resObj = null;
            // Only ANT_BAND has response data; every other type yields null.
            if (dataType == BLConsts.eMPBLInterrupts.ANT_BAND)
            {
                resObj = m_bandsValidation;
            }
            return resObj;
        }
        protected override void FillQueriesWithAttributes()
        {
            // Prepares the stages that UpdateInternalData routes, plus metadata, remote management
            // and stand-alone state, all for the current MIB device type.
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.GC_QUERY_META_DATA, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.ULC_SW_STATUS, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.ULC_SW_ERROR, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.ULC_SW_METADATA, _mibDeviceType);

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.REMOTE_MANAGEMENT, _mibDeviceType);
            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.GC_QUERY_STAND_ALONE_STATE, _mibDeviceType);
           
        }
        protected override void UpdateAgentVersionValues()
        {
            int sval;
            // These values are read before base processing, and Name is copied from SiteName only
            // after it.
            if (TryExtractIntVal(Results, MibAttributes.MobilTypeInCpe + 0, out sval))
            {
                MobilityType = (BLConsts.MobilityTypes)sval;
            }
            if (TryExtractIntVal(Results, MibAttributes.HsuIdInHsu + 0, out sval))
            {
                HsuId = sval;
            }
            if (TryExtractIntVal(Results, MibAttributes.CpeLinkStateDirect + 0, out sval))
            {
                _linkState = (BLConsts.eCpeStates)sval;
            }

            string svalStr;
            if (TryExtractStringVal(Results, MibAttributes.SerialNumber + 0, out svalStr))
            {
                SerialNumber = svalStr;
            }
            if (TryExtractIntVal(Results, MibAttributes.WebProtocol + 0, out sval))
            {
                _httpState = (GlobalConsts.eWISupportState)sval;
            }
            base.UpdateAgentVersionValues();
            Name = SiteName;
        }

        protected override void UpdateStatusAccordingAgentVersion()
        {
            // In indirect mode, a device without indirect support, or an HbsUlc below AV_5_0_50,
            // is blocked and the read-only check is skipped.
            if (IsIndirectMode)
            {
                if (!UlcInDirectSupported ||
                    (this is SwuDeviceHbsUlc &&
                     AgentVersion < AV_5_0_50))
                {

                    Status = SwuStatus.CannotUpgradeIndirectNotSupported;
                    return;
                }
                
            }
            // A read-only set mode replaces the status with the matching read-only status.
            if (BLMethods.IsSetModeReadonly(OduSetMode))
            {
                Status = BLMethods.GetStatusFromReadonlyMode(OduSetMode);
            }
        }
        protected override void OnFinishFinishConnectivityProblem(EventArgs e)
        {
            base.OnFinishFinishConnectivityProblem(e);
            // Ends a pending local request with failure so its callback is not left waiting.
            RaiseLocalRequestFinished(false);
        }
        protected bool UpdateIndirectSupported()
        {
            return AgentVersion >= AV_4_9_35;
        }

        #region SW-Methods

        public override void UpdateStatus(GlobalConsts.eProjectType projectType)
        {
            // A matching project, or the ODU project, clears statuses that only blocked this
            // device; for example, CannotUpgradeLinkDown becomes NotStarted. For any other
            // project, a NotStarted device becomes OduOnlyInPtpMode and other statuses stay.
            if (ProjectType == projectType || 
                projectType == GlobalConsts.eProjectType.GC_PROJECT_TYPE_ODU)
            {
                if (Status == SwuStatus.OduOnlyInPtpMode 
                    || Status == SwuStatus.CannotUpgradeLinkDown
                    || Status == SwuStatus.CannotUpgradeInIndirectMode
                    || Status == SwuStatus.CannotUpgradeReadOnly)
                {
                    Status = SwuStatus.NotStarted;
                }
            }
            else if (Status == SwuStatus.NotStarted)//project is not ODU and Status is NotStarted
            {
                Status = SwuStatus.OduOnlyInPtpMode;
            }
        }

        public override void UpdateUlcPackageStatus(SwuStatus status)
        {
            // The package status applies only to a device that has not started, so it never
            // overwrites progress or an error.
            if (Status == SwuStatus.NotStarted)
            {
                Status = status;
            }
        }

        /// <summary>
        /// Upgrade Software on Device
        /// </summary>
        /// <param name="withBackup">Indicates if device should be backed up</param>
        /// <param name="cancelReset">In case of rollback- indicates if reset is needed</param>
        /// <param name="swuFinishedAction">Callback action</param>
        /// <param name="swuBackupFinishedAction">Callback to be used when Backup is finished</param>
        public virtual void StartUpgrade(bool withBackup, bool cancelReset, Action<ISwuDeviceUlc> swuFinishedAction, Action<ISwuDeviceUlc> swuBackupFinishedAction)
        {
            // Each upgrade builds a fresh SwChangeService. With a backup it starts at
            // DownloadFile, otherwise at Prepare, and progress starts at 15.
            _changeService = new SwChangeService(this, cancelReset);
            _swuFinishedAction = swuFinishedAction;
            if (withBackup)
            {
                _swuBackupFinishedAction = swuBackupFinishedAction;
            }
            Progress = 15;
            _changeService.SendEvent(withBackup ? SwuUlcEventIds.DownloadFile : SwuUlcEventIds.Prepare);
        }

        /// <summary>
        /// Starts making backup in Device
        /// </summary>
        /// <param name="filePath"></param>
        /// <param name="swuFinishedAction">Callback action</param>
        public void StartBackup(string filePath, Action<ISwuDeviceUlc> swuFinishedAction)
        {
            // fromConfig is false for backups started here. The full backup service starts through
            // OnUploadingFile and the basic one through the DownloadFile event.
            _changeService = GetBackupService(false, filePath);
            GlobalMethods.Log("Backup Started", false);
            _swuFinishedAction = swuFinishedAction;
            Progress = 15;
            if (FullBackupRestoreSupported)
            {
                (_changeService as IBackupService).OnUploadingFile();
            }
            else
            {
                _changeService.SendEvent(SwuUlcEventIds.DownloadFile);
            }
        }

        /// <summary>The backup of the ILinuxBackupRestore contract: StartBackup, reported as success and status.</summary>
        public void BackupData(string filePath, Action<bool, string> callbackAction)
        {
            // The device argument is ignored; the result is taken from IsFinishedSuccessfully and
            // the Status name when the backup reports completion.
            StartBackup(filePath, device =>
            {
                if (callbackAction != null)
                    callbackAction(IsFinishedSuccessfully, Status.ToString());
            });
        }

        public void GetManagerIp(Action<bool> callback)
        {
            // The device is re-registered with the SNMP service before the query. The reply
            // reaches UpdateManagerIp, which ends the local request.
            SetCallBackLocalRequest(callback);
            DeregisterDeviceFromSnmpService();
            RegisterDeviceToSnmpService();

            _queriesHelper.FillQuery(_queries, GlobalConsts.eQueryStages.QUERY_MANAGER_IP, _mibDeviceType);
            InsertQueryToQueue(GlobalConsts.eQueryStages.QUERY_MANAGER_IP, SessionId,
                               GlobalConsts.eBusinessLogicTypes.BLMQueryResponse);
        }

        public virtual bool CheckResidential()
        {
            // Base devices are never residential; subclasses may override this.
            return false;
        }

        public override void RestartProgress()
        {
            base.RestartProgress();
            // Restarting progress also disposes the current service, and the field keeps its
            // reference.
            if(_changeService != null)
                _changeService.Dispose();
        }

        protected override void UpdateInternalData(MessageBaseEventArgs e, ref int counter,
            BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.GC_BGND_GENERAL, int index = 0)
        {
            // With no results, or with a disposed device, there is nothing to route.
            if (Results == null || Results.Count == 0 || IsDisposed)
                return;

            try
            {
                switch (e.QueryStage)
                {
                    case GlobalConsts.eQueryStages.ULC_SW_STATUS:
                        UpdateSwuStatus();
                        break;
                    case GlobalConsts.eQueryStages.ULC_SW_ERROR:
                        UpdateSwuError();
                        break;
                    case GlobalConsts.eQueryStages.ULC_SW_METADATA:
                        UpdateSwuMetadata();
                        break;
                    case GlobalConsts.eQueryStages.QUERY_MANAGER_IP:
                        UpdateManagerIp();
                        break;
                    default:
                        base.UpdateInternalData(e, ref counter, interrupType, index);
                        break;
                }
            }
            catch (Exception ex)
            {
                // Exceptions from any handler are logged and swallowed, so they do not propagate
                // to the caller.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion

        #region ISwuDeviceUlc Methods

        public void CleanBackupRestoreResources()
        {
            // Same steps as CleanUpAfterFinish: stop the FTPS server and dispose the service.
            CleanupAfterFinish();
        }

        public void UpdateSwuError(string description = null)
        {
            // With no description, the text is read from ulcSwError, where an empty string is
            // accepted. If that read fails, the previous DescriptionStatus is kept and still
            // reported.
            if (description == null)
            {
                string val;
                if (TryExtractStringValEmptyAllowed(Results, MibAttributes.ulcSwError + 0, out val))
                {
                    DescriptionStatus = val;
                }
            }
            else
            {
                DescriptionStatus = description;
            }
            if (_swuErrorHandler != null)
            {
                _swuErrorHandler(DescriptionStatus);
            }
            NotifyOfPropertyChange(() => DescriptionStatus);
        }

        public bool DeviceSwuWithoutIpSupported { get; private set; }

        public GlobalConsts.IpStack IPStack { get; set; }

        public string IPv6Address { get; set; }

        public string IPAddress { get; set; }

        public void ProccessFinished()
        {
            // IsInProcess is cleared before the callback runs, so the callback sees the device as
            // idle.
            IsInProcess = false;
            if (_swuFinishedAction != null)
            {
                _swuFinishedAction(this);
            }
        }

        #endregion

        public void BackupFinished()
        {
            // Null unless an upgrade with a backup stored a callback that ClearSwuData has not yet
            // removed.
            if (_swuBackupFinishedAction != null)
            {
                _swuBackupFinishedAction(this);
            }
        }

        public void ContinueUpgrade()
        {
            // Resumes the upgrade service by sending TaskDone; this needs a service created by
            // StartUpgrade.
            _changeService.SendEvent(SwuUlcEventIds.TaskDone);
        }

        protected virtual void UpdateManagerIp()
        {
            string ipVal;
            // The local request ends with success even when no manager IP is returned, and
            // ManagerIp then keeps its value.
            if (TryExtractStringVal(Results, MibAttributes.ManagerIp + 0,
                out ipVal))
            {
                ManagerIp = ipVal;
            }
            RaiseLocalRequestFinished(true);
        }

        public void ClearSwuData()
        {
            // Drops both upgrade callbacks so later finish events reach no one; _callbackAction is
            // not cleared.
            _swuFinishedAction = null;
            _swuBackupFinishedAction = null;
        }

        /// <summary>
        ///     Insert Query To Queue
        ///     Multiple values case - SNMP_VALUES
        /// </summary>
        /// <param name="query"></param>
        public void InsertQueryToQueue(GlobalConsts.eQueryStages query)
        {
            // Uses SessionId as the index and the query-response logic type.
            InsertQueryToQueue(query, SessionId, GlobalConsts.eBusinessLogicTypes.BLMQueryResponse);
        }

        /// <summary>
        ///     Updates metadata value and callback.
        /// </summary>
        private void UpdateSwuMetadata()
        {
            string buffer;
            if (TryExtractStringVal(Results, MibAttributes.ulcSwMetadate + 0, out buffer))
            {
                string[] tokens;
                // The metadata is comma-separated. More than two tokens, for example "a,b,c",
                // passes the raw text to the pending callback.
                tokens = buffer.Split(',');

                // Check empty main file
                if (tokens.Length > 2)
                {
                    // just for invoking callback
                    if (_callbackAction != null)
                        _callbackAction(true, buffer);
                }

                // The service is told to process the same package whether or not the callback ran.
                // A missing value goes to ProcessEmptyMetadata instead.
                _changeService.ProcessSamePackage();
            }
            else
            {
                _changeService.ProcessEmptyMetadata();
            }
        }

        private void UpdateSwuStatus()
        {
            int buffer;
            // The raw number is cast to UlcSmStatuses and passed to the service. Each successful
            // read resets NumOfRetries to MAX_NUM_OF_RETRIES.
            if (TryExtractIntVal(Results, MibAttributes.ulcSwStatus + 0, out buffer))
            {
                GlobalMethods.Log("SWU UpdateSwuStatus: " + buffer, false);
                _changeService.UlcDeviceSwuStatus = (UlcSmStatuses) buffer;
                NumOfRetries = MAX_NUM_OF_RETRIES;
            }
        }

        public void UpdateSwuStatusConectivityProblem()
        {
            // After a successful finish, a lost connection is ignored. Otherwise the service
            // receives SoftReset with "snmp", which is logged as an Error status.
            if (IsFinishedSuccessfully)
                return;
            GlobalMethods.Log("SWU UpdateSwuStatus: " + UlcSmStatuses.Error, false);
                _changeService.SendEvent(SwuUlcEventIds.SoftReset, "snmp");
        }

        public override void Dispose()
        {
            // Clears the local request callback, disposes the service and then disposes the base.
            SetCallBackLocalRequest(null);
            if (_changeService != null)
                _changeService.Dispose();
            base.Dispose();
        }

        private void CleanupAfterFinish()
        {
            if (_ftpsServer != null)
            {
                _ftpsServer.StopServer();
            }
            if (_changeService != null)
                _changeService.Dispose();
        }

        private SwChangeServiceBase GetBackupService(bool fromConfig, string backupFilePath)
        {
            // Full support yields BackupServiceDuo, which does not take fromConfig; both services
            // receive the target file name.
            if (FullBackupRestoreSupported)
                return new BackupServiceDuo(this) {BackupFileName = backupFilePath};

            return new BackupService(this, fromConfig) {BackupFileName = backupFilePath};
        }
    }
}
