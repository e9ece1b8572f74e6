using System.Runtime.CompilerServices;

// The tests read the server's accounts (DefaultSettings) and its certificate (Resources.FtpsSrv).
[assembly: InternalsVisibleTo("UnitTests")]
