/*
 * Registers the attribute list for the EQS_BtsWizard query stage into a shared dictionary of
 * per-stage attribute maps. FillQuery builds a fixed list of CMibAttribute entries. Each entry
 * carries the stage, an attribute name, an index list, a numeric value, a set of device-type flags
 * and a software feature. The list goes through the base class's GetFilteredAttributes, and the
 * result is stored in the inherited _attributes field. The stage is added only when that result is
 * non-empty, and a stage already in the dictionary is left untouched.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    /// <summary>
    /// Holds no state of its own beyond the inherited _attributes field, which FillQuery overwrites
    /// on each call that gets past the guard.
    /// </summary>
    public class BtsWizardQuery : TypeQueryBase
    {
        /// <summary>
        /// The early return is what makes repeated calls harmless, because Dictionary.Add throws on
        /// a duplicate key. On that early return _attributes keeps whatever it held before. A call
        /// whose filter produced nothing leaves the stage absent, so the next call rebuilds and
        /// refilters the list.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // if this query been initialized already
            if (queries.ContainsKey(GlobalConsts.eQueryStages.EQS_BtsWizard))
                return;

            // A single-element index list holding "0". The same list object is passed to every
            // entry below rather than one list per attribute.
            List<string> index1 = new List<string>(1) { "0" };

            // Most entries target BtsPtp | BtsSector with SwFeature.None. The exceptions are
            // IPv6DefaultGateway, which is tied to SwFeature.IPv6, and AttachedAntennaIndication,
            // which targets HsuUlc | HbsUlc and ORs two features together. NumberOfChannels,
            // ChannelDefaultFreq and ChannelAllowabilityStr get Activated set to false by the
            // object initializer after construction. The literal 4294967296 on the last entry is
            // 2^32, beyond the 32-bit range, so the fourth constructor parameter must accept a
            // 64-bit value.
            var attributes = new List<CMibAttribute>{     
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.LinkPassword                        ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.DefaultGateway                      ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.IPv6DefaultGateway					,index1, 32768                  , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.IPv6),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.NumberOfChannels                    ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None){Activated = false},
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.ChannelDefaultFreq                  ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None){Activated = false},
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.ChannelAllowabilityStr              ,index1, 2                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None){Activated = false},
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.ChannelBwAvailable                  ,index1, 1                      ,MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                           , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.AntennaGain                         ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.MinAntennaGain                      ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
			                    new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.MaxAntennaGain                      ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.MinTxPower                          ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.DesiredTxPower                      ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.FeederLoss                          ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.AntennaConnectionType               ,index1, 2                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.MaxTxPower                          ,index1, 1                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.SectorSupportedCbws                ,index1, 4                      , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
		                        new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.FrequencyBandID                     ,index1, 67108864               , MibDeviceTypes.BtsPtp | MibDeviceTypes.BtsSector                          , SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_BtsWizard, MibAttributes.AttachedAntennaIndication           ,index1, 4294967296             , MibDeviceTypes.HsuUlc | MibDeviceTypes.HbsUlc                             , SwFeature.Feature_FixedHSU_actSelect_ActAntDetection | SwFeature.Feature_SWDL_AntRelatedInfo)
            };

            _attributes = GetFilteredAttributes(attributes);

            // Only a non-empty filtered map is registered, so code that looks up EQS_BtsWizard
            // must handle the key being absent.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.EQS_BtsWizard, _attributes);
        }
    }
}
