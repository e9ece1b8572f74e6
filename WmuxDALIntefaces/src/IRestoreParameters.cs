/*
 * Holds the device attributes that a restore is checked against. All of them are settable strings,
 * except band IDs, which are kept as a list.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces
{
    public interface IRestoreParameters
    {
        string ProductId { get; set; }
        string HwVersion { get; set; }
        List<string> DeviceBandIds { get; set; }
        string AggregateCapacity { get; set; }
        string Aes256Encryption { get; set; }
        string RadioRevision { get; set; }
        string TcSupported { get; set; }
        string SyncESupported { get; set; }
        string IsResidentialHbs { get; set; }
    }
}
