using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// The data layer of a point-to-point link session (IDataAccess.Link).
    /// </summary>
    public interface ILink
    {
    }

    /// <summary>
    /// Entry point to the data layer: login, session data layers and communication; it notifies
    /// about property changes.
    /// </summary>
    public interface IDataAccess: INotifyPropertyChanged
    {
        /// <summary>
        /// oneTime marks a single login; the result arrives through the callback.
        /// </summary>
        void Login(LoginParams loginParams, bool oneTime, System.Action<AsyncResponceEventArgs<ILoginResult>> callback);
               
        void Logout();

        /// <summary>
        /// Handles the startup arguments before login; the pre-login result is passed to the
        /// callback.
        /// </summary>
        void InitApplication(string[] args, ResultCallback<IPreLoginResult> callback);

        /// <summary>
        /// Goes on with a login that needs more user input after Login.
        /// </summary>
        void ContinueLogin(ContinueLoginParams userParams, System.Action<AsyncResponceEventArgs<ILoginResult>> callback);

        /// <summary>
        /// Builds BTS upload configurations from the given IP and community pairs.
        /// </summary>
        IEnumerable<IBtsUploadConfiguration> GetBtsUploadConfigurationList(IEnumerable<BLConsts.IpCommunityPair> ipCommunityPairs);
        void DisposeUploadService();

        IMpTrapCollection MpTrapCatcherManager { get; }

        ICTrapCatcherManager TrapCatcherManager { get; }

        IProjectDetect ProjectDetector { get; }

        /// <summary>
        /// Communication adapter used by the business logic.
        /// </summary>
        ICommunicationAdapter BLCLAdapter { get; }
                
        WmuxDALIntefaces.ILink Link { get; }

        ISector Sector { get; }

        ICpeDataLayer CpeDataLayer { get; }

        IPtpDataLayer PtpDataLayer { get; }

        ISyncDataLayer SyncDataLayer { get; }

        IUserDataLayer DataLayer { get; }

        /// <summary>
        /// True while a session with a target is open.
        /// </summary>
        bool IsConnected { get; }

        IOutFile OutFileWriter { get; }

        ISoftwareUpgradeProvider SwuProvider { get; }

        IFtaProcessController FtaController { get; }

        IBulkConfigurationProcessController BulkConfigController { get; }

        /// <summary>
        /// Creates a new instance of communication adapter.
        /// </summary>
        /// <param name="controllerParams">The controller parameters.</param>
        /// <param name="projectType">The target project type.</param>
        /// <param name="swuMode">Should create communication adapter, that will ignore the project type check in GetMyProjectType function.</param>
        /// <returns>Returns the communication adapter</returns>
        ICommunicationAdapter CreateCommunicationAdapter(SBLControllerParams controllerParams, GlobalConsts.eProjectType projectType, bool swuMode = false);
        
        /// <summary>
        /// Replaces the read and write communities used to reach the target.
        /// </summary>
        void UpdateCommunities(string readCommunity, string writeCommunity);
        
        /// <summary>
        /// Points the session at another IP address.
        /// </summary>
        void ChangeTarget(string ipAddress);     
    }

}
