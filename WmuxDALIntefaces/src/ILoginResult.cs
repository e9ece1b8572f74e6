/*
 * Carries a login outcome: an error flag, message and icon type, and validity flags for IP,
 * password, read-only and read-write communities and proxy IP. It also holds OpenOptions and
 * UncheckWithProxy flags, warnings, an OTA flag, the local IP, a connection error type and the
 * local connection mode.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces.Fta;

namespace WmuxDALIntefaces
{
    #region Help classes

    // help classes for communications
    public interface ILoginResult
    {
        bool HasError { get; }

        string ErrorMessage { get; }

        bool IsIpValid { get; }

        bool IsPasswordValid { get; }

        bool IsReadOnlyCommunityValid { get; }

        bool OpenOptions { get; }

        bool IsReadWriteCommunityValid { get; }

        bool IsProxyIpValid { get; }

        bool UncheckWithProxy { get; }

        GlobalConsts.eNotifyIcon ErrorType { get; }

        IList<string> Warnings { get; }

        bool IsOtaConnection { get; }

        string LocalIpAddress { get; }

        ConnectionToDeviceErrors ConnectionErrorType { get; }

        GlobalConsts.LocalConnectionModes LocalConnectionMode { get; }
    }

    #endregion Help classes
}
