// Stand-in for SecureBlackbox's SBTypes and SBCryptoProv: the enums and provider types that 003
// names (SSL mode, certificate validity, host role, certificate-store kinds, transfer mode).
namespace SBTypes
{
    public enum TSBSSLMode { slmSSLNone, slmSSLExplicit, slmSSLImplicit }

    public enum TSBCertificateValidity { cvOk, cvSelfSigned, cvInvalid, cvStorageError, cvChainUnvalidated }

    public enum TSBHostRole { hrServer, hrClient, hrBoth }

    public enum TSBStorageAccessType { atCurrentService, atCurrentUser, atCurrentUserGroupPolicy, atLocalMachine, atLocalMachineEnterprise, atLocalMachineGroupPolicy, atServices, atUsers }

    public enum TSBStorageProviderType { spDefault, spOS }

    public enum TSBStorageType { stSystem, stRegistry, stLDAP, stMemory }

    public enum TSBFileTransferMode { ftmOverwrite, ftmSkip, ftmAppendToEnd, ftmResume, ftmOverwriteIfDiffSize, ftmResumeIfLarger }
}

namespace SBCryptoProv
{
    /// <summary>A crypto provider; the stand-in uses .NET's own cryptography, so it has no members.</summary>
    public class TElCustomCryptoProvider { }

    public class TElCustomCryptoProviderManager { }
}
