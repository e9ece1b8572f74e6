/*
 * Registers the eQS_LQD_REPORT stage: six link-quality and alarm-threshold attributes, each listed
 * twice, all for BtsSector at index "1" under SwFeature.LinkQualityDisplay. In the first six
 * entries the fourth argument is 1L << 27 and SupportedToMask is set to 1 << 30. The last six
 * repeat the same attributes in the same order with 1L << 40 and no SupportedToMask. Both groups
 * go to GetFilteredAttributes together, and the filtered set is added under the stage key only if
 * it is not empty.
 */
using System.Collections.Generic;
using WmuxCommonCS;
using WmuxDALIntefaces;

// ReSharper disable once CheckNamespace
namespace WmuxDALCommon
{
    public class LqdDataQuery : TypeQueryBase
    {
        #region Methods

        public override void FillQuery(Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> queries)
        {
            // This guard has the same role as in the other builders: it avoids a duplicate-key
            // exception from Dictionary.Add and keeps a set that is already registered.
            if (queries.ContainsKey(GlobalConsts.eQueryStages.eQS_LQD_REPORT))
            {
                return;
            }

            // All twelve descriptors share this one-element list holding index "1".
            List<string> ifIndex = new List<string>(1) { "1" };

            // The two groups must stay parallel: same attribute names, order, device type and
            // feature. Only the fourth argument and the presence of SupportedToMask tell them
            // apart, so an attribute added to only one group would be described for only one of
            // those two settings.
            List<CMibAttribute> attributes = new List<CMibAttribute>
            {
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.LinkQualityHsuCurrentDownlink,
                    ifIndex, 
                    1L << 27,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
                {
                    // 1 << 30 is an int shift worth 1073741824. It is the same value the RADIUS
                    // query writes as 0x40000000.
                    SupportedToMask = 1 << 30
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.LinkQualityHsuCurrentUplink,
                    ifIndex, 
                    1L << 27,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
                {
                    SupportedToMask = 1 << 30
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmThresholdDl,
                    ifIndex,
                    1L << 27,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
                {
                    SupportedToMask = 1 << 30
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmThresholdUl,
                    ifIndex, 
                    1L << 27,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
                {
                    SupportedToMask = 1 << 30
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmClearThresholdDl,
                    ifIndex, 
                    1L << 27,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
                {
                    SupportedToMask = 1 << 30
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmClearThresholdUl,
                    ifIndex, 
                    1L << 27,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
                {
                    SupportedToMask = 1 << 30
                },
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.LinkQualityHsuCurrentDownlink,
                    ifIndex,
                    1L << 40,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.LinkQualityHsuCurrentUplink,
                    ifIndex,
                    1L << 40,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmThresholdDl,
                    ifIndex,
                    1L << 40,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmThresholdUl,
                    ifIndex,
                    1L << 40,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmClearThresholdDl,
                    ifIndex,
                    1L << 40,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay),
                new CMibAttribute(GlobalConsts.eQueryStages.eQS_LQD_REPORT,
                    MibAttributes.AlarmClearThresholdUl,
                    ifIndex,
                    1L << 40,
                    MibDeviceTypes.BtsSector,
                    SwFeature.LinkQualityDisplay)
            };

            // Both variants of each attribute reach GetFilteredAttributes, so the returned set is
            // the only record of which variant is kept.
            _attributes = GetFilteredAttributes(attributes);

            // Add query
            if (_attributes.Count > 0)
            {
                // When nothing survives filtering, no key is written, and the next FillQuery on
                // the same map will build and filter the twelve descriptors again.
                queries.Add(GlobalConsts.eQueryStages.eQS_LQD_REPORT, _attributes);
            }
        }

        #endregion Methods
    }
}
