/*
 * Adds, removes by id, clears and reads alerts. GetAlerts returns a main message and the alert
 * list through out parameters, and AddAlert's message is optional.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public partial interface IMultipleAlertsManager
    {
        void AddAlert(GlobalConsts.eAlertIds alertId, GlobalConsts.eNodeNames nodeName, GlobalConsts.eSeverities severity, string alertMessage = "");
        void AddAlerts(List<IAlert> alerts);
        void ClearAlerts();
        void Dispose();
        void GetAlerts(out string mainMessage, out List<IAlert> alerts);
        void RemoveAlert(GlobalConsts.eAlertIds alertId);
    }
}
