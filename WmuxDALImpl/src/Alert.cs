/*
 * Builds an alert record with an id, node name, severity and text. Outside this assembly the
 * record cannot be changed, and when no message is passed the text comes from the global resources
 * for that alert id.
 */
using System;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl
{
    public class Alert : IAlert
    {
        public Alert(GlobalConsts.eAlertIds alertId, string nodeName, int severity, string alertMessage = "")
        {
            AlertId     = alertId;
            NodeName    = nodeName;
            Severity    = severity;
            // An empty message and a null message both fall back to the resource lookup.
            AlertStr    = string.IsNullOrEmpty(alertMessage) ? GetAlertById(alertId) : alertMessage;
        }

        private string GetAlertById(GlobalConsts.eAlertIds p_eAlertId)
        {
            try
            {
                // The resource key is "multiMsg" followed by the enum's numeric value, so id 5
                // looks up "multiMsg5". Any exception during lookup is logged and yields an empty
                // text, so construction does not fail here.
                string m_sTrapName = @"multiMsg" + (int)p_eAlertId;
                return GlobalResource.ResourceManager.GetString(m_sTrapName, GlobalResource.Culture);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);

                return "";
            }
        }

        public int Severity { get; private set; }
        public GlobalConsts.eAlertIds AlertId { get; private set; }
        public string AlertStr { get; internal set; }
        public string NodeName { get; private set; }
    }
}
