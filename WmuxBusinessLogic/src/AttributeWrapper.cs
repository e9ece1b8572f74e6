/*
 * Holds one MIB attribute together with its query stage, its local and remote index lists, a
 * release bitmask, a monitor type, and per-side support and activation flags. The constructors
 * chain down to the full one, which starts both support flags at false and all three activation
 * flags at true. UpdateMask is what turns the support flags on, by testing the stored mask against
 * a release bitmask for the device or the remote community. The two index lists are kept by
 * reference, so later changes the caller makes to those lists show through AttrIndices and
 * AttrIndicesRemote.
 */
using System;
using System.Collections.Generic;

using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;

namespace WmuxBusinessLogic
{
    public class AttributeWrapper
    {
      
        GlobalConsts.eQueryStages m_QueryStage;
        string m_MIBAttributeName;
        List<string> m_AttrIndices;
        List<string> m_AttrIndicesRemote;
        bool m_supportedLocal;
        bool m_supportedRemote;
        long m_mask;
        bool m_activated;
        bool m_activatedLocal;
        bool m_activatedRemote;
        CDeviceManagerBase.eMonitorAttrType m_monitorType;

        /// <summary>
        /// An attribute without a release mask: every release has it.
        /// </summary>
        internal AttributeWrapper(GlobalConsts.eQueryStages p_queryStage, string p_attrName,
                                    List<string> p_attrIndices, List<string> p_attrIndicesRemote)
            : this(p_queryStage, p_attrName, p_attrIndices, p_attrIndicesRemote, -1L)
        { }

        /// <summary>
        /// Fills in eMonitorAttrTypeNone as the monitor type. The two-list constructor above passes
        /// -1L, which has every bit set, so any nonzero release bitmask marks that attribute as
        /// supported.
        /// </summary>
        internal AttributeWrapper(GlobalConsts.eQueryStages p_queryStage, string p_attrName,
                                    List<string> p_attrIndices, List<string> p_attrIndicesRemote, long p_mask)
            : this(p_queryStage, p_attrName, p_attrIndices, p_attrIndicesRemote, p_mask, CDeviceManagerBase.eMonitorAttrType.eMonitorAttrTypeNone)
        { }


        internal AttributeWrapper(GlobalConsts.eQueryStages p_queryStage, string p_attrName,
                                    List<string> p_attrIndices, List<string> p_attrIndicesRemote, long p_mask,
                                    CDeviceManagerBase.eMonitorAttrType p_monitorType)
        {

            m_QueryStage = p_queryStage;
            m_MIBAttributeName = p_attrName;
            m_AttrIndices = p_attrIndices;
            m_AttrIndicesRemote = p_attrIndicesRemote;
            // Both sides stay unsupported until UpdateMask runs for that side's community type.
            m_supportedLocal = false;
            m_supportedRemote = false;
            m_mask = p_mask;
            m_monitorType = p_monitorType;
            // Activation defaults to on for the attribute and for each side, independent of
            // support.
            m_activated = true;
            m_activatedLocal = true;
            m_activatedRemote = true;
        }

        public GlobalConsts.eQueryStages QueryStage
        {
            set { m_QueryStage = value; }
            get { return m_QueryStage; }
        }

        internal string MIBAttributeName
        {
            get { return m_MIBAttributeName; }
        }

        internal List<string> AttrIndices
        {
            set { m_AttrIndices = value; }
            get { return m_AttrIndices; }
        }

        internal List<string> AttrIndicesRemote
        {
            set { m_AttrIndicesRemote = value; }
            get { return m_AttrIndicesRemote; }
        }

        internal bool SupportedLocal
        {
            set { m_supportedLocal = value; }
            get { return m_supportedLocal; }
        }

        internal bool SupportedRemote
        {
            set { m_supportedRemote = value; }
            get { return m_supportedRemote; }
        }

        internal CDeviceManagerBase.eMonitorAttrType MonitorType
        {
            set { m_monitorType = value; }
            get { return m_monitorType; }
        }

        /// <summary>
        /// Setting the mask does not recompute SupportedLocal or SupportedRemote; call UpdateMask
        /// again afterwards.
        /// </summary>
        internal long Mask
        {
            set { m_mask = value; }
            get { return m_mask; }
        }


        internal bool Activated
        {
            set { m_activated = value; }
            get { return m_activated; }
        }

        internal bool ActivatedLocal
        {
            set { m_activatedLocal = value; }
            get { return m_activatedLocal; }
        }


        internal bool ActivatedRemote
        {
            set { m_activatedRemote = value; }
            get { return m_activatedRemote; }
        }

        internal void UpdateMask(GlobalConsts.eCommunityType p_communityType, long p_releaseBitMask)
        {
            try
            {
                //first verify if the current MIB is supported, check the release bitmask
                if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeDevice)
                {
                    // Any shared bit makes this true. For example, mask 0x4 with release 0x6 gives
                    // 0x4, so it is supported; with release 0x3 the AND is 0, so it is not.
                    m_supportedLocal = Convert.ToBoolean(m_mask & p_releaseBitMask);

                }
                else if (p_communityType == GlobalConsts.eCommunityType.eCommunityTypeRemote)
                {
                    // Community types other than device and remote change neither flag.
                    m_supportedRemote = Convert.ToBoolean(m_mask & p_releaseBitMask);

                }
            }
            catch (Exception ex)
            {
                // If anything throws, the error is logged and both flags keep their previous
                // values.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }

        }

    }
}
