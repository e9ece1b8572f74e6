/*
 * Declares two internal data carriers with no logic of their own. CpeConfigData holds per-CPE
 * configuration values as auto-properties, and LinksCompData holds per-link readings, mostly as
 * public fields. Neither class checks ranges or raises change notifications, so the code that
 * fills them must supply valid values.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl
{
    class CpeConfigData
    {
        public int CpeId { get; set;}
        public string Name { get; set;}
        public string Location { get; set;}
        public string LinkName { get; set; }
        public int UpMir { get; set; }
        public int DownMir { get; set; }
        public int DualAntennaTxMode { get; set; }
        public int MobilityType { get; set; }
        public int MobilityLevel { get; set; }
        public int RateIndex { get; set;}
        public string MacAddrInBts { get; set;}
        public int UpTs { get; set; }
        public int DownTs { get; set; }
        public bool LanPortsConnection { get; set; }
        public int ServiceCategoryId { get; set; }
        public int RssHoThreshold { get; set; }
        public int UpResources { get; set; }
        public int DownResources { get; set; }
        public int ResourceType { get; set; }
        public int DelaySensitivity { get; set; }
        public int LqdActive { get; set; }
        public double LqdBaseDl { get; set; }
        public double LqdBaseUl { get; set; }
        /// <summary>
        /// These are whole numbers, while LinksCompData declares LqdCurrentDl and LqdCurrentUl as
        /// double, so moving a value from that class into this one needs an explicit conversion.
        /// </summary>
        public int LqdCurrentDl { get; set; }
        public int LqdCurrentUl { get; set; }
        public int DhcpFilter { get; set; }
        public int PppoeFilter { get; set; }

        /// <summary>
        /// LinkName starts as the literal "Name" instead of null. Every other member starts at its
        /// type default: 0, false or null.
        /// </summary>
        public CpeConfigData()
        {
            LinkName = "Name";
        }
    }

    class LinksCompData
    {
        public int LinkState;
        public int WorkingMode;
        public string SessionId;
        public int BtsEhtTput;
        public int CpeEhtTput;
        public int BtsRss;
        public int BtsRssBal;
        public int CpeRss;
        public int CpeRssBal;
        public int TxOperMode;
        /// <summary>
        /// The byte and frame counters are unsigned 32-bit values, so their range is 0 to
        /// 4294967295 and they cannot hold negative numbers.
        /// </summary>
        public UInt32 CpeInBytes;
        public UInt32 CpeOutBytes;
        public UInt32 CpeInFrames;
        public UInt32 CpeOutFrames;
        public int CpeId;
        public CTxRxRate TxRxRate;
        public int CpeChangeCounter;
        public int BtsChain1Rss;
        public int BtsChain2Rss;
        public int BtsChain3Rss;
        public int CpeChain1Rss;
        public int CpeChain2Rss;
        public int CpeChain3Rss;
        public int CpeRateIndex;
        public int CpeCurrentCbwInd;
        public bool CpeIsSGI;
        public int BtsRateIndex;
        public int BtsCurrentCbwInd;
        public bool BtsIsSGI;
        public int BsaAzimuth;
        public int TcPerf;
        public int SyncEPerf;
        public string AtpcStatus;
        public int DLThroughputEst;
        public int ULThroughputEst;
        public string Ip;
        public string Name;
        public string Location;
        public string SerialNumber;
        public string MacAddress;
        public int Range;
        public int DLMaxTput;
        public int ULMaxTput;
        public int CapacityLimit;
        public int CpeAntennaType;
        public GlobalConsts.eAntennaType BtsAntennaType;
        /// <summary>
        /// Starts false, so a new instance counts as invalid until something sets it.
        /// </summary>
        public bool IsValid;
        /// <summary>
        /// These few auto-properties behave like the fields around them; being properties adds no
        /// notification and no validation.
        /// </summary>
        public bool AntennaAutoSelectSupported { get; set; }
        public WmuxDALIntefaces.AntennaAlignment.DeviceAlignmentStatuses AntennaAlignmentState { get; set; }
        public double LqdCurrentDl { get; set; }
        public double LqdCurrentUl { get; set; }
        public string AggregateCapacity;
        public int DLPeakTput;
        public int ULPeakTput;
        public bool TcSupport;
        public bool SyncESupport;
        public int MgNumber;
    }
}
