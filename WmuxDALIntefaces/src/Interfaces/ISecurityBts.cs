/*
 * Adds BTS-side settings to ISecurity: AES-256 status and enabled and supported flags, an 802.1X
 * authenticator, a re-authentication period, the accounting mode and the NAS identifier
 * convention.
 */
using System.Security.Cryptography.X509Certificates;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALIntefaces.Interfaces
{
  public interface ISecurityBts : ISecurity
  {
    Aes256Statuses Aes256Status { get; }
    /// <summary>
    /// Only this flag is settable, while status and support are read-only, and the interface does
    /// not link them.
    /// </summary>
    bool Aes256Enabled { get; set; }
    bool Aes256Supported { get; }
    Authenticator8021X Authenticator8021X { get; set; }
    int ServicedotXReAuthenticatePeriod { get; set; }
    /// <summary>
    /// false - Manual Mode
    /// true  - Automatic Mode
    /// </summary>
    bool AccountingMode8021x { get; set; }
    NasIdentifierConvention NasIdentifier { get; set; }
  }
}
