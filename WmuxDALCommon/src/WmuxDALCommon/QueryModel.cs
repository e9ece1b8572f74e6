// The query model of the SNMP query catalogue: the device-type flags that each attribute is
// tagged with, the attribute itself (CMibAttribute), the contract of a stage builder
// (ITypeQueryBase) and the logic of one software-capability character (SwFeatureLogic).
// Written from the catalogue's callers (TypeQueryBase, QueriesHelper, DeviceBase and the
// 99 TypeQueryBase subclasses).
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// The kinds of device that a MIB attribute applies to, one bit each. A device holds the bits
    /// of what it is (a point-to-point base station also seen from its remote side holds
    /// BtsPtp | BtsPtpRemote); TypeQueryBase keeps an attribute when its mask shares a bit with
    /// the device's.
    /// </summary>
    [System.Flags]
    public enum MibDeviceTypes : long
    {
        None = 0,
        BtsPtp = 1 << 0,
        BtsPtpRemote = 1 << 1,
        BtsSector = 1 << 2,
        CpeRemoteSector = 1 << 3,
        CpePtp = 1 << 4,
        CpePtpRemote = 1 << 5,
        CpeDirectSector = 1 << 6,
        Gsu = 1 << 7,
        Isu = 1 << 8,
        Osu = 1 << 9,
        BtsUpload = 1 << 10,
        BtsSwu = 1 << 11,
        CpeSwu = 1 << 12,
        HbsUlc = 1 << 13,
        HsuUlc = 1 << 14,
        JalnoViaSwu = 1 << 15,
        Detector = 1 << 16,
        DetectionBts = 1 << 17,
        DetectionCpe = 1 << 18,
        DetectionOld = 1 << 19,

        // Other names that the device classes (009, 019) give the same kinds.
        OUTDOOR = BtsSector,            // the sector base station (CBtsManager)
        Cbts = BtsSector,
        Ulc = HbsUlc,                   // a base station that runs the Linux (ULC) software
        CpeUlc = HsuUlc,
        MibUploadTypeBts = BtsUpload,
        ptp = BtsPtp,                   // BtsPointToPoint, local side
        cpe = BtsPtpRemote,             // BtsPointToPoint seen from the remote side
        Mp = CpePtp,                    // CpePointToPoint, local side
        PtpMonitorDevice = CpePtpRemote,
        // A subscriber unit: the remote unit of a sector (009 CCpeManagerRemote) and the unit
        // that detection finds (019 DetectionDeviceCpe) take this name, so it holds both bits.
        Cpe = CpeRemoteSector | DetectionCpe,
        Bts5K = DetectionBts,
        WMUX_GSU = Gsu,
        GSU = Gsu,
        WMUX_ISU = Isu,
        OSU = Osu
    }

    /// <summary>One MIB attribute of a query stage: its name, indices, and when it is read.</summary>
    public class CMibAttribute
    {
        public CMibAttribute(GlobalConsts.eQueryStages queryStage, string name, List<string> indices,
                             long supportedMask, MibDeviceTypes mibDeviceMask)
        {
            QueryStage = queryStage;
            Name = name;
            Indices = indices ?? new List<string>();
            SupportedMask = supportedMask;
            MibDeviceMask = mibDeviceMask;
            SwFeatureList = new List<SwFeature>();
            Activated = true;
        }

        public CMibAttribute(GlobalConsts.eQueryStages queryStage, string name, List<string> indices,
                             long supportedMask, MibDeviceTypes mibDeviceMask, SwFeature swFeature)
            : this(queryStage, name, indices, supportedMask, mibDeviceMask)
        {
            AddFeature(swFeature);
        }

        public CMibAttribute(GlobalConsts.eQueryStages queryStage, string name, List<string> indices,
                             long supportedMask, List<SwFeature> swFeatures, MibDeviceTypes mibDeviceMask)
            : this(queryStage, name, indices, supportedMask, mibDeviceMask)
        {
            if (swFeatures != null)
                swFeatures.ForEach(AddFeature);
        }

        /// <summary>The tags that mean "no capability decides" do not enter the list.</summary>
        private void AddFeature(SwFeature swFeature)
        {
            if (swFeature == SwFeature.None || swFeature == SwFeature.GeneralAttribute || swFeature == SwFeature.LastVersion)
                return;
            if (!SwFeatureList.Contains(swFeature))
                SwFeatureList.Add(swFeature);
        }

        public GlobalConsts.eQueryStages QueryStage { get; private set; }

        /// <summary>MIB name (a key of 005 MibAttributes).</summary>
        public string Name { get; private set; }

        /// <summary>The row indices read; one variable per index.</summary>
        public List<string> Indices { get; set; }

        /// <summary>Release bits from which the attribute exists (SupportedFeaturesMp masks).</summary>
        public long SupportedMask { get; set; }

        /// <summary>Release bits from which the attribute no longer exists; 0 = no end.</summary>
        public long SupportedToMask { get; set; }

        public MibDeviceTypes MibDeviceMask { get; set; }

        /// <summary>Capabilities that gate the attribute (TypeQueryBase.GetFilteredAttributes).</summary>
        public List<SwFeature> SwFeatureList { get; private set; }

        /// <summary>Set when the attribute passed the filter for the current device.</summary>
        public bool Supported { get; set; }

        /// <summary>Switched off attributes stay in the stage but are not read.</summary>
        public bool Activated { get; set; }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>A builder of one query stage (the catalogue's TypeQueryBase subclasses).</summary>
    public interface ITypeQueryBase
    {
        void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries);
        void UpdateQuery(MibDeviceTypes deviceType, long supportedReleaseMask, Dictionary<SwFeature, SwFeatureLogic> featuresList = null);
        void AddAttribute(CMibAttribute attribute);
        void UpdateAtrributesIndexes(List<string> attributes, List<string> indexes);
        void UpdateAttributesActivation(List<string> attributes, bool activated);
    }

    /// <summary>
    /// One character of the device's software-capability string (one character a SwFeature, in
    /// the enum's order): '0' the feature is there but off, '1' on, a higher digit a mode of it
    /// (on as well); 'Z' (past the end of the string) or any other character: the device does not
    /// know the feature.
    /// </summary>
    public class SwFeatureLogic : ISwFeatureLogic
    {
        protected readonly char _value;

        public SwFeatureLogic(char value)
        {
            _value = value;
        }

        public virtual bool IsExist()
        {
            return char.IsDigit(_value);
        }

        public virtual bool IsSupported()
        {
            return IsExist() && _value != '0';
        }

        /// <summary>True only for the plain "on" character '1' (a mode digit is not).</summary>
        public virtual bool IsCapabilitySupported()
        {
            return _value == '1';
        }

        public string Mode()
        {
            return _value.ToString();
        }

        public override string ToString()
        {
            return Mode();
        }
    }

    /// <summary>
    /// RADIUS accounting and EAP-SIM: the character is a set of bits, 1 = authentication,
    /// 2 = accounting; the feature counts as supported when the accounting bit is set.
    /// </summary>
    public class SwFeatureLogicSupportRadiusAccounting : SwFeatureLogic
    {
        public SwFeatureLogicSupportRadiusAccounting(char value)
            : base(value)
        {
        }

        public override bool IsSupported()
        {
            return IsExist() && ((_value - '0') & 2) != 0;
        }
    }
}
