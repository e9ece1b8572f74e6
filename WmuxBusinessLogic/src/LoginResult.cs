/*
 * Holds the outcome of a login or connection attempt as a set of independent properties: validity
 * flags for the password, communities and IP addresses, error details, warnings and connection
 * mode. Every setter is internal, so only code in this assembly fills the values and other callers
 * can only read them.
 */
namespace WmuxBusinessLogic 
{
    using System.Collections.Generic;
    using WmuxCommonCS;
    using WmuxDALIntefaces;
    using WmuxDALIntefaces.Fta;

    public class LoginResult : ILoginResult
    {
        public bool HasError { get; internal set; }

        public string ErrorMessage { get; internal set; }

        public bool IsPasswordValid { get; internal set; }

        public bool IsReadOnlyCommunityValid { get; internal set; }

        public bool OpenOptions { get; internal set; }

        public bool IsReadWriteCommunityValid { get; internal set; }

        public bool UncheckWithProxy { get; internal set; }

        public GlobalConsts.eNotifyIcon ErrorType { get; internal set; }

        public bool IsIpValid { get; internal set; }

        public bool IsProxyIpValid { get; internal set; }

        /// <summary>
        /// Null until some code in this assembly assigns a list, because nothing initializes it.
        /// </summary>
        public IList<string> Warnings { get; internal set; }

        public bool IsOtaConnection { get; internal set; }

        public string LocalIpAddress { get; internal set; }

        public ConnectionToDeviceErrors ConnectionErrorType { get; internal set; }

        public GlobalConsts.LocalConnectionModes LocalConnectionMode { get; internal set; }
    }
}
