/*
 * Defines the EQS_Inventory stage as a list of ten CMibAttribute entries, all at index "0" with
 * SwFeature.None, aimed at the BtsSwu, CpeSwu and JalnoViaSwu device kinds. FillQuery skips the
 * work when the stage is already registered. Otherwise it filters the list through the inherited
 * GetFilteredAttributes into _attributes and adds the stage only if something survives.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;



namespace WmuxDALCommon
{
    public class InventoryQuery : TypeQueryBase
    {
        /// <summary>
        /// The guard keeps Dictionary.Add from throwing on a second call with the same dictionary.
        /// It also means _attributes is not refreshed when the stage already exists.
        /// </summary>
        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // if this query been initialized already
            if (queries.ContainsKey(GlobalConsts.eQueryStages.EQS_Inventory))
                return;

            // One shared "0" index list serves all ten entries.
            List<string> index1 = new List<string>(1) { "0" };

            // The fourth argument is always 1 here. The device flags are OR-ed, so SysUpTime
            // applies to any of the three switch kinds. NumberOfLinks is limited to BtsSwu, and
            // the two 2k entries to JalnoViaSwu only.
            var attributes = new List<CMibAttribute>{     
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.SysUpTime                                ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.JalnoViaSwu, SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.SysObjectID                              ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.JalnoViaSwu, SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.ProductName                              ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.JalnoViaSwu, SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.SerialNumber                             ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.JalnoViaSwu, SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.ConnectionType                           ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.JalnoViaSwu, SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.CurrentFrequency                        ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu | MibDeviceTypes.JalnoViaSwu, SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.NumberOfLinks                            ,index1, 1, MibDeviceTypes.BtsSwu                                                             , SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.ActualConnectMode                        ,index1, 1, MibDeviceTypes.BtsSwu | MibDeviceTypes.CpeSwu                               , SwFeature.None)                         ,
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.SessionState2k                           ,index1, 1, MibDeviceTypes.JalnoViaSwu                                                           , SwFeature.None),
                                new CMibAttribute(GlobalConsts.eQueryStages.EQS_Inventory, MibAttributes.MasterSlave2k                            ,index1, 1, MibDeviceTypes.JalnoViaSwu                                                           , SwFeature.None)
            };

            // ActualConnectMode targets BtsSwu and CpeSwu but not JalnoViaSwu. Whatever survives
            // filtering here is the only copy that reaches the dictionary.
            _attributes = GetFilteredAttributes(attributes);

            // An empty filtered result leaves EQS_Inventory unregistered, so lookups must allow
            // for the missing key and later calls will retry.
            if (_attributes.Count > 0)
                queries.Add(GlobalConsts.eQueryStages.EQS_Inventory, _attributes);
        }
    }
}
