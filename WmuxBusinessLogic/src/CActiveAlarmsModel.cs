/*
 * Requests the current alarm table and looks up interface descriptions through the adapter at
 * Link.DeviceManager.CLAdapter. GetActiveAlarmsTableAsynch sends one asynchronous subtree request
 * for four alarm attributes, tagged with the eActiveAlarmsDataUpdated query stage, and returns
 * nothing, so the table arrives only through whatever handles that stage. GetInterfaceDescription
 * makes a blocking GetData call for a single ifDescr entry built from an interface index. Both
 * methods log exceptions through ErrorLogger and do not rethrow.
 */
namespace WmuxBusinessLogic
{
    using System;
    using WmuxCommonCS;
    using WmuxMVCInterfaces;

    public class CActiveAlarmsModel : IActiveAlarmsModel
    {
        /// <summary>
        /// The four ATTR_CURR_ALARM constants below are the variable names sent together in one
        /// subtree request; the interface index one yields values that can later be passed to
        /// GetInterfaceDescription.
        /// </summary>
        private const string ATTR_CURR_ALARM_TIME = "winlink1000OduAgnCurrAlarmTimeT";
        private const string ATTR_CURR_ALARM_TEXT = "winlink1000OduAgnCurrAlarmText";
        private const string ATTR_CURR_ALARM_INTERFACE_INDEX = "winlink1000OduAgnCurrAlarmIfIndex";
        private const string ATTR_CURR_ALARM_SEVERITY = "winlink1000OduAgnCurrAlarmSeverity";
        private const string ATTR_CURR_ALARM_INTERFACE_DESCRIPTION = "ifDescr";
        /// <summary>
        /// Interface index that GetInterfaceDescription treats as having no interface, compared as
        /// an exact string before any parsing.
        /// </summary>
        private const string NO_INTERFACE_DESCRIPTION = "65535";
        /// <summary>
        /// Separates the variable name from the index in a request key, for example "ifDescr" and
        /// index 3 give "ifDescr|3".
        /// </summary>
        private const string LINE_DELIMITER = "|";

        public CActiveAlarmsModel()
        {}

        /// <summary>
        /// Get the Active Alarms Table
        /// </summary>
        /// <param name="communityType">The masther device for monitor</param>
        public void GetActiveAlarmsTableAsynch(GlobalConsts.eCommunityType communityType)
        {
            try
            {
                // The column set of the alarm table; adding an attribute here adds it to the same
                // single request.
                System.Collections.Generic.List<string> variables = new System.Collections.Generic.List<string>()
                {
                    ATTR_CURR_ALARM_TIME,
                    ATTR_CURR_ALARM_TEXT,
                    ATTR_CURR_ALARM_INTERFACE_INDEX,
                    ATTR_CURR_ALARM_SEVERITY
                };
                
                WmuxCommonCS.SSNMPCommunication sSnmpComunication = new SSNMPCommunication();
                sSnmpComunication.Variables = variables;
                sSnmpComunication.CommunityType = communityType;
                sSnmpComunication.QueryStage = GlobalConsts.eQueryStages.eActiveAlarmsDataUpdated;
                // With IsAsinc set the call returns at once, and any failure after submission is
                // not reported to this method.
                sSnmpComunication.IsAsinc = true;

                Link.DeviceManager.CLAdapter.GetSubTreeAsynch(sSnmpComunication);
            }
            catch (Exception e)
            {
                // Failures are logged and swallowed, so the caller gets no sign that the request
                // was never sent.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Get the interface description of interface passed, for specific monitor type
        /// </summary>
        /// <param name="p_interfaceIndex">The interface</param>
        /// <param name="p_communityType">The monitor type</param>
        /// <returns>Return the interface description</returns>
        public string GetInterfaceDescription(string p_interfaceIndex, GlobalConsts.eCommunityType p_communityType)
        {
            // Stays empty on every failure path, so callers cannot tell "no description" from
            // "query failed".
            string interfaceDescription = System.String.Empty;
            try
            {
                string variableToGet = String.Empty;

                System.Collections.Generic.List<string> input = new System.Collections.Generic.List<string>();

                int result = 0;
                WmuxCommonCS.SNMPVariables snmpVariables = null;

                // if interface is no interface, don't need to query the interface description
                if (p_interfaceIndex.Equals(NO_INTERFACE_DESCRIPTION))
                {
                    return System.String.Empty;
                }

                // Non-numeric indexes such as "abc" also return empty; a null index throws at the
                // Equals call above, which the catch logs before returning empty.
                if (!Int32.TryParse(p_interfaceIndex, out result))
                {
                    return System.String.Empty;
                }

                // The parsed integer is used, not the raw text, so "007" becomes "ifDescr|7".
                variableToGet = ATTR_CURR_ALARM_INTERFACE_DESCRIPTION + LINE_DELIMITER + result;

                input.Add(variableToGet);

                // Only the first returned value is used, and only when the status is eNoError and
                // at least one variable came back.
                if (Link.DeviceManager.CLAdapter.GetData(input, p_communityType,
                    GlobalConsts.eBusinessLogicTypes.eNone, ref snmpVariables) ==
                    GlobalConsts.ErrorStatusSNMP.eNoError &&
                    snmpVariables != null && snmpVariables.Count > 0)
                {
                    interfaceDescription = snmpVariables[0].Value;
                }
            }
            catch(Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }

            return interfaceDescription;
        }

        #region IActiveAlarmsModel Members

        public void Dispose()
        {
           
        }

        #endregion
    }
}
