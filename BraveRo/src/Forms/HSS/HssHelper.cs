// Written for the build (no file of the project held it): HssHelper, the two HSS decisions that
// 025's HSS configuration and wizard pages and 026's wizard managers ask for. The rules are those
// of 026's older copy of the HSS wizard page (CPagePanelHSSOld.IsMasterSwitchNeeded/IsTxDisabled).
using System;
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo
{
    public static class HssHelper
    {
        /// <summary>True when the desired states need a manual master/slave switch: with the local site
        /// master, the remote desired state decides; with it slave, the local one; STANDBY, SLAVE or
        /// MASTER needs the switch.</summary>
        public static bool IsMasterSwitchNeeded(GlobalConsts.eHSSOperatingStates p_localDesiredHSSOperState, GlobalConsts.eHSSOperatingStates p_remoteDesiredHSSOperState)
        {
            try
            {
                GlobalConsts.eCommunityType masterCommunityType = default(GlobalConsts.eCommunityType);
                if (Link.LocalSiteReflector != null)
                {
                    masterCommunityType = Link.LocalSiteReflector.MasterCommunityType;
                }
                if (masterCommunityType == GlobalConsts.eCommunityType.MASTER_SITE)
                {
                    return NeedsSwitch(p_remoteDesiredHSSOperState);
                }
                if (masterCommunityType == GlobalConsts.eCommunityType.SLAVE_SITE)
                {
                    return NeedsSwitch(p_localDesiredHSSOperState);
                }
                return false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>True when Tx traffic must be disabled: a site going to MASTER that detects master,
        /// slave or conflicting pulses, or a site going to SLAVE that detects slave pulses.</summary>
        public static bool IsTxDisabled(GlobalConsts.eHSSOperatingStates p_localDesiredHSSOperState, GlobalConsts.eHSSOperatingStates p_remoteDesiredHSSOperState)
        {
            try
            {
                return IsTxDisabled(p_localDesiredHSSOperState, Link.LocalSiteReflector) ||
                       IsTxDisabled(p_remoteDesiredHSSOperState, Link.RemoteSiteReflector);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private static bool NeedsSwitch(GlobalConsts.eHSSOperatingStates p_state)
        {
            return p_state == GlobalConsts.eHSSOperatingStates.STANDBY ||
                   p_state == GlobalConsts.eHSSOperatingStates.SLAVE ||
                   p_state == GlobalConsts.eHSSOperatingStates.MASTER;
        }

        private static bool IsTxDisabled(GlobalConsts.eHSSOperatingStates p_desiredState, CDeviceReflection p_site)
        {
            GlobalConsts.eHSSExtPulsesDetectionStatus detection = GlobalConsts.eHSSExtPulsesDetectionStatus.ERROR;
            if (p_site != null && p_site.HSSState != null)
            {
                detection = p_site.HSSState.ExternalPulsesDetectionStatus;
            }
            if (p_desiredState == GlobalConsts.eHSSOperatingStates.MASTER)
            {
                return detection == GlobalConsts.eHSSExtPulsesDetectionStatus.MASTER_PULSE_DETECTED ||
                       detection == GlobalConsts.eHSSExtPulsesDetectionStatus.CONFLICTING_PULSES_DETECTED ||
                       detection == GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED ||
                       detection == GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED_AND_CONFLICT;
            }
            if (p_desiredState == GlobalConsts.eHSSOperatingStates.SLAVE)
            {
                return detection == GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED ||
                       detection == GlobalConsts.eHSSExtPulsesDetectionStatus.SLAVE_PULSE_DETECTED_AND_CONFLICT;
            }
            return false;
        }
    }
}
