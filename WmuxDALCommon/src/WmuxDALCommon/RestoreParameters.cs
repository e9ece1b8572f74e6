/*
 * Carries the target device's attributes, which ValidateRestore compares with a loaded backup's
 * stored values. Band ids arrive here as a list, and ValidateHwRevision may rewrite HwVersion.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public sealed class RestoreParameters : IRestoreParameters
    {
        public string ProductId { get; set; }  
        public string HwVersion { get; set; }          
        public List<string> DeviceBandIds { get; set; }
        public string AggregateCapacity { get; set; }        
        public string Aes256Encryption { get; set; }        
        public string TcSupported { get; set; }
        public string SyncESupported { get; set; }  
        public string RadioRevision { get; set; }
        public string IsResidentialHbs { get; set; }

    }
}
