/*
 * Extends the SNMP-based upgrade device with base-station data: string-keyed sorted dictionaries
 * of attached HSUs, the HsusSnList strings, the IP stack, restore data and the extended image
 * mode.
 */
using System;
using System.Collections.Generic;
using static WmuxCommonCS.BLConsts;
using LogoFX.Data;
using WmuxDALIntefaces.Interfaces;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ISwuDeviceBts : ISnmpBasedDeviceForSwu
    {
        bool Full64TsAllocated { get; }

        SortedDictionary<String, String> HsusDict { get; set; }
        /// <summary>
        /// Values are ISwuDeviceCpeForIndirectConnection entries, each holding a session id, name
        /// and IP. As a SortedDictionary, it enumerates in key order under the default string
        /// comparer.
        /// </summary>
        SortedDictionary<String, ISwuDeviceCpeForIndirectConnection> LinkHsusDict { get; set; }
        List<String> HsusSnList { get; }
         bool HbsGen3 { get; }
         IpStack IpStack { get; set; }
        /// <summary>
        /// Takes the integer id of one HSU, the same kind of id that ISwuResidentialHsu exposes as
        /// HsuId.
        /// </summary>
        void UpdateResourceAllocation(int hsuId);
        string GetResidentialList();
        IVxWorksRestorable DeviceDataForRestore { get; }
        string GetLanStatusListAsString();
        ExtendedImageSupportModes ExtendedImageMode { get; }

    }
}
