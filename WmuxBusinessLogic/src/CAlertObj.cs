// Missing piece of the project, written from its callers (CDeviceReflection, 025 AlertsManager and
// the HSS forms, 026 wizards): one alert to show the user, by id, screen node and severity.
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    public class CAlertObj
    {
        public CAlertObj(GlobalConsts.eAlertIds p_alertId, GlobalConsts.eNodeNames p_nodeName, GlobalConsts.eSeverities p_severity)
        {
            AlertId = p_alertId;
            NodeName = p_nodeName;
            Severity = p_severity;
            AlertStr = GetAlertById(p_alertId);
        }

        public GlobalConsts.eAlertIds AlertId { get; private set; }
        public GlobalConsts.eNodeNames NodeName { get; private set; }
        public GlobalConsts.eSeverities Severity { get; private set; }

        /// <summary>The alert text: the resource "multiMsg" + numeric id (as 009 Alert), else empty.</summary>
        public string AlertStr { get; set; }

        private static string GetAlertById(GlobalConsts.eAlertIds p_alertId)
        {
            try
            {
                return GlobalResource.ResourceManager.GetString("multiMsg" + (int)p_alertId, GlobalResource.Culture) ?? string.Empty;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return string.Empty;
            }
        }
    }
}
