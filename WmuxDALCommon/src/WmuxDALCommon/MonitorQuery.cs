/*
 * Builds the set of MIB attributes polled in the MonitoringAttributes query stage and registers it
 * in the caller's stage-to-attributes dictionary. FillQuery declares each candidate as a
 * CMibAttribute tagged with that stage, an index row, a long value that is always a single power
 * of two, a device-type mask joined with |, and a SwFeature. The whole list goes to
 * GetFilteredAttributes, which this class inherits. The result is stored in _attributes and added
 * under the MonitoringAttributes key only when it holds at least one entry. A dictionary that
 * already has that key is left untouched.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Provides only the monitoring stage. All of its behaviour is the FillQuery override, which
    /// uses GetFilteredAttributes and the _attributes member, both declared outside this class.
    /// </summary>
    public class MonitorQuery : TypeQueryBase
    {
        /// <summary>
        /// Works in three steps. First it returns early if the stage is already registered. Then it
        /// builds the unfiltered candidate list in three batches: the initializer plus two AddRange
        /// calls. Finally it filters and registers. The batch and region order only sets the order
        /// of the list handed to the filter. Which devices an entry targets comes from its own mask
        /// and feature arguments, not from the region it sits in. The dictionary passed in is
        /// changed in place and nothing is returned.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // Dictionary.Add at the end throws ArgumentException when the key already exists, so
            // this guard lets FillQuery be called more than once on the same dictionary without
            // failing.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.MonitoringAttributes))
            {
                // On this path _attributes is not reassigned and keeps whatever it held before.
                // The existing entry for the stage is neither merged with nor replaced by the
                // candidates built below.
                return;
            }

            // Single-index row holding "0". One instance is created per call and passed to every
            // entry except the Radius ones at the end, so all of those attributes receive the same
            // list reference.
            var indexRow = new List<string> { "0" };
            // Two-index row holding "1" and "2". It is used only by the six Radius server
            // connectivity entries in the last batch, so those attributes get two indices where
            // every other entry gets one.
            var indexRowNotification = new List<string> { "1", "2" };

            #region PTP\Sector Attribtues

            // First batch, mainly BtsPtp and BtsSector attributes, though several masks also reach
            // CPE types or Gsu and Isu. Only BtsMonitorComp, LinksMonitorComp, CpesChangesCounter
            // and Aes256Status leave Activated unset; every other entry here is created with
            // Activated = false. The HSS entries target base stations only, under SwFeature.Hss.
            // HssCurrentState, HssSyncStatus and HssPulseStatus are declared again for Gsu and Isu
            // in the last batch with 1L instead of 2L, so editing one copy does not change the
            // other. BtsUtilMonitorComp and LinksUtilMonitorComp are the only entries here that
            // also set SupportedToMask.
            var queryAttributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.BtsMonitorComp, indexRow, 1L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.Gsu | MibDeviceTypes.Isu,
                    SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.LinksMonitorComp,
                    indexRow, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CpesChangesCounter,
                    indexRow, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.None),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CurrentTxPower,
                    indexRow, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.TotalTxPower, indexRow, 1L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.MaxEIRP, indexRow, 1L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RealTimeAndDate,
                    indexRow, 1L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector |
                    MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.None)
                {
                    Activated = false
                },
                //HSS
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssCurrentState, indexRow, 2L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssSyncStatus, indexRow, 2L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssPulseStatus, indexRow, 2L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssSyncStatusEthernet,
                    indexRow, 8192L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssHsmIpAddress,
                    indexRow, 8192L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssHsmIpv6Address,
                    indexRow, 32768L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssDelayToHsm,
                    indexRow, 8192L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssAcquisitionSeconds,
                    indexRow, 8192L, MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector, SwFeature.Hss)
                {
                    Activated = false
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.BtsUtilMonitorComp,
                    indexRow, 512L, MibDeviceTypes.BtsSector, SwFeature.None)
                {
                    Activated = false,
                    SupportedToMask = 0x80000000
                },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.LinksUtilMonitorComp,
                   indexRow, 512L, MibDeviceTypes.BtsSector, SwFeature.None)
                {
                    Activated = false,
                    SupportedToMask = 0x80000000
                },
                //AES256
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.Aes256Status, indexRow, 2048L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.Aes),
            };

            #endregion
            #region CPE Attributes

            // Second batch, labelled CPE, although the GPS entries also include BtsPtp and
            // BtsSector and the first RateIndexCurrent entry is for BtsPtp alone. RateIndexCurrent
            // is declared three times, one device type each. BtsPtp gets 131072L and starts
            // inactive. CpePtp gets 131072L and CpeDirectSector gets 524288L, and both leave
            // Activated unset. A change to that attribute must be repeated in each of the three
            // entries. Besides that BtsPtp entry, only the six GPS entries,
            // BatteryShutdownTimeLeft and AlignmentStatus are created with Activated = false here.
            queryAttributes.AddRange(new[]
            {
                //GPS 
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsState, indexRow, 4096L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                     SwFeature.Gps) { Activated = false },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsLongitude, indexRow, 4096L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                   SwFeature.Gps) { Activated = false },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsLatitude, indexRow, 4096L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                   SwFeature.Gps) { Activated = false },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsAltitude, indexRow, 4096L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                    SwFeature.Gps) { Activated = false },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsTime, indexRow, 4096L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                   SwFeature.Gps) { Activated = false },
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsNumSatellites, indexRow, 4096L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                    SwFeature.Gps) { Activated = false },
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RateIndexCurrent, indexRow, 131072L,
                    MibDeviceTypes.BtsPtp, SwFeature.None) { Activated = false },
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RateIndexCurrent, indexRow, 131072L,
                   MibDeviceTypes.CpePtp, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RateIndexCurrent, indexRow, 524288L,
                   MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CurrentRateCbw, indexRow, 524288L,
                    MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CurrentRateGI, indexRow, 524288L,
                    MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RssLocal, indexRow, 1L,
                    MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RssBalanceLocal, indexRow, 1L,
                    MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CurrentFrequency,
                   indexRow, 1L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.Throughput, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.TxOperationMode,
                   indexRow, 1L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.TotalFrames, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.PortInBytes, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.PortOutBytes, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.PortInFrames, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.PortOutFrames, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CpeStateDirect, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CpeLinkStateDirect,
                   indexRow, 1L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.ChangesCounter, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CpeRemoteMonitorComp,
                   indexRow, 1L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.CpeRemoteStaticComp,
                   indexRow, 1L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.OduSetMode, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.LinkDistance, indexRow, 1L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes,
                   MibAttributes.BatteryShutdownTimeLeft, indexRow, 4096L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,
                   SwFeature.ShutdownTime) { Activated = false },
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.AlignmentStatus, indexRow, 65536L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.Alignment) { Activated = false },
               new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RssChainsLocal, indexRow, 131072L,
                   MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None)
            });

            #endregion

            // Third batch, covering HSS for Gsu and Isu, GPS for Gsu and Osu, WiFi, two CPE-only
            // entries and Radius connectivity. The GPS names repeat those of the second batch but
            // use the mask Gsu | Osu, the value 1L and no Activated = false. The second-batch
            // copies use 4096L and start inactive. UserAuthenticationRadiusServerConnectivity
            // appears twice, both under SwFeature.RadiusAccounting and both with BtsSector in the
            // mask. One is sector-only with 268435456L and SupportedToMask 0x40000000. The other
            // uses 35184372088832L and adds BtsPtp and BtsPtpRemote. Every Radius entry is created
            // inactive and uses indexRowNotification.
            queryAttributes.AddRange(new[]
            {
                //RUI
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssNumOfAssociatedCU, indexRow, 8192L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.Hss),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssPulseType, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.Hss),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssSyncStatus, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.Hss),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssPulseStatus, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.Hss),
                 new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HssCurrentState, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Isu, SwFeature.Hss),
                 //OSU
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsState, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Osu, SwFeature.Gps),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsLongitude, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Osu, SwFeature.Gps),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsLatitude, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Osu, SwFeature.Gps),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsAltitude, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Osu, SwFeature.Gps),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsNumSatellites, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Osu, SwFeature.Gps),
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.GpsTime, indexRow, 1L,
                    MibDeviceTypes.Gsu | MibDeviceTypes.Osu, SwFeature.Gps),
                //WiFi
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.WifiApStatus, indexRow, 1048576L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector,SwFeature.WiFiAp)
                {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.WifiRSSI, indexRow, 1048576L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.WiFiAp)
                {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.WifiMac, indexRow, 1048576L,
                    MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector | MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.WiFiAp)
                {Activated = false},
                
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.ActualConnectMode, indexRow, 1048576L,
                    MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),

                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HsuAirCompressedMon,
                   indexRow, 8388608L, MibDeviceTypes.CpePtp | MibDeviceTypes.CpeDirectSector, SwFeature.None),

                               //Radius
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RadiusServerConnectivity,
                    indexRowNotification, 16777216L, MibDeviceTypes.BtsSector, SwFeature.None){Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HbsServicedotXRadiusServerConnectivity,
                    indexRowNotification, 68719476736L, MibDeviceTypes.BtsSector, SwFeature.HbsService){Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.UserAuthenticationRadiusServerConnectivity,
                    indexRowNotification, 268435456L, MibDeviceTypes.BtsSector, SwFeature.RadiusAccounting) {Activated = false, SupportedToMask = 0x40000000},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.UserAuthenticationRadiusServerConnectivity,
                    indexRowNotification, 35184372088832L, MibDeviceTypes.BtsPtp| MibDeviceTypes.BtsSector| MibDeviceTypes.BtsPtpRemote, SwFeature.RadiusAccounting){Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.RadiusAccountingServerConnectivity,
                    indexRowNotification, 35184372088832L, MibDeviceTypes.BtsSector, SwFeature.Radius) {Activated = false},
                new CMibAttribute(GlobalConsts.eQueryStages.MonitoringAttributes, MibAttributes.HbsServicedotXRadiusAccountingServerConnectivity,
                    indexRowNotification, 35184372088832L, MibDeviceTypes.BtsSector, SwFeature.HbsService){Activated = false}
            });

            // The combined list, including its repeated attribute names and per-device copies, is
            // turned by the inherited GetFilteredAttributes into the string-keyed dictionary. That
            // dictionary is both kept in _attributes and registered below. Which candidates
            // survive is decided by that method, not here.
            _attributes = GetFilteredAttributes(queryAttributes);
            // When the filter keeps nothing, no key is added. Callers therefore cannot assume
            // MonitoringAttributes is present after FillQuery returns. A later call with the same
            // dictionary will also pass the guard at the top and build the list again. _attributes
            // is still assigned in that case and holds the empty result.
            if (_attributes.Count > 0)
            {
                // Registers the same dictionary instance that _attributes refers to. The key
                // cannot already exist here, because the guard at the top returned in that case.
                queries.Add(GlobalConsts.eQueryStages.MonitoringAttributes, _attributes);
            }
        }
    }
}
