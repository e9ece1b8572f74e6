/*
 * Wraps an SNMP manager (CLSNMPManager or SNMPManagerSwu) behind ICommunicationAdapter. Callers
 * pass variables as pipe-separated "name|index|value" strings, and the adapter resolves each name
 * to an OID and syntax through the manager's MIB before issuing get, get-next or set requests.
 * Replies and failures come back through the manager's RequestResponse and RequestFailure events.
 * SNMP_Response and SNMP_Failure route them by query stage, asynch flag and business-logic type to
 * this adapter's public events, to the table-walk logic, or to a lazily created multi-request
 * controller. Synchronous calls block on a semaphore until a handler stores the reply in shared
 * fields and releases it. Most properties pass straight through to the current manager.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Net;
using System.Threading;
using System.Diagnostics;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
     /// <summary>
     /// Holds one manager at a time, and nearly every member reads m_CLManger. After Dispose sets
     /// it to null, members that touch it throw NullReferenceException; those wrapped in try/catch
     /// log the exception and return their error value instead.
     /// </summary>
     public class CBLCommunicationAdapter : IDisposable, ICommunicationAdapter
    {
        #region const
         /// <summary>
         /// Separates the name, index and value fields of caller strings; the resolved strings sent
         /// to the manager use it as well, to append the value and the MIB syntax.
         /// </summary>
         const char PIPE = '|';
         /// <summary>
         /// Split on PIPE this gives name, index "0" and value "1", which SetBroadCastToTarget
         /// turns into "OID.0|1|syntax".
         /// </summary>
         const string ATTR_BROADCAST_SET = "winlink1000OduAdmBroadcast|0|1";
        #endregion const

        #region public members
        
        public delegate void BLFailureCleareEventHandler(GlobalConsts.eCommunityType p_communityType);
        #endregion public members

        #region private members

        /// <summary>
        /// Guards Dispose(bool) so FreeResources runs at most once per instance.
        /// </summary>
        private bool m_disposed;

		/// <summary>
		/// The active manager. ChangeTarget(string) replaces it when the address family changes,
		/// and FreeResources sets it to null.
		/// </summary>
		private CLSNMPManager m_CLManger;
        /// <summary>
        /// Base OID of the table walk in progress, set by GetSubTreeAsynch and emptied when a walk
        /// ends. Only one walk is tracked at a time: a second GetSubTreeAsynch overwrites this and
        /// clears m_lastResultTable.
        /// </summary>
        private string m_lastTableOID = string.Empty;
        /// <summary>
        /// Results of the last synchronous reply, written by SNMP_Response before it releases
        /// m_pool and read by GetData after WaitOne.
        /// </summary>
        private SNMPVariables m_lastResultsAsynchRequest;
        /// <summary>
        /// Error status of the last synchronous reply or failure; SetData, GetData and
        /// SetVariableOnTarget return or test it after WaitOne.
        /// </summary>
        private GlobalConsts.ErrorStatusSNMP m_lastSNMPError;
        private ISynchronizeInvoke m_synchObject;
        /// <summary>
        /// Rows of the walk in progress, keyed by the last numeric component of a variable ID;
        /// handed to TableAsynchResponse when the walk ends, then cleared.
        /// </summary>
        private Dictionary<int, SNMPVariables> m_lastResultTable;
        private Semaphore m_pool;
        /// <summary>
        /// Null until the first GetMultiRequest, and null again after DisposeMultiRequest or
        /// FreeResources. While set, it receives every MultiGetType reply and failure.
        /// </summary>
        private CMultiRequestsController m_multiRequestsController;
        #endregion private members

        #region Constructors

        /// <summary>
        ///CBLCommunicationAdapter Constructor
        /// </summary>
        /// <param name="p_BLControllerParams"></param>
        public CBLCommunicationAdapter( SBLControllerParams p_BLControllerParams, bool swuMode = false)
        {
            // BLControllerParams is stored first because ChangeTarget(string) later rebuilds a
            // manager from it. Any exception is logged, then rethrown as a plain Exception
            // carrying only the message.
            try
            {
                BLControllerParams = p_BLControllerParams;
                // The SWU manager is assigned to the CLSNMPManager field. ChangeTarget(string)
                // rebuilds with CLSNMPManager whatever this flag was.
                if (swuMode)
                {
                    m_CLManger = new SNMPManagerSwu(p_BLControllerParams);
                }
                else
                {
                    m_CLManger = new CLSNMPManager(p_BLControllerParams);
                }
                m_CLManger.StartManager();
                m_synchObject = p_BLControllerParams.SynchronizeObject;

                // The semaphore starts at zero with a maximum of 1: each synchronous request
                // blocks until its single reply or failure releases it. Each adapter instance has
                // its own semaphore, so a reply releases only a waiter of this instance.
                m_pool = new Semaphore(0, 1);
                m_lastResultsAsynchRequest = new SNMPVariables();
                m_lastResultTable = new Dictionary<int, SNMPVariables>();

                addHandlers();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                throw new Exception(ex.Message);
            }
        }
        #endregion Constructors

        #region Dispose Methods

        public void Dispose()
        {
            Dispose(true);
        }

        /// <summary>
        /// The explicit interface implementation forwards to the public Dispose, so both paths
        /// share the m_disposed guard.
        /// </summary>
        void IDisposable.Dispose()
        {
            Dispose();
        }

        /// <summary>
        /// Dispose
        /// </summary>
        /// <param name="disposing">disposing</param>
        protected virtual void Dispose(bool disposing)
        {
				 // FreeResources catches its own exceptions, so m_disposed is set even if part of
				 // the cleanup failed, and a second Dispose does nothing.
				 try
				 {

                     if (!m_disposed)
					 {
                        FreeResources();

                        m_disposed = true;
					 }
				 }
				 catch (Exception ex)
				 {
                     ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion Dispose Methods

        #region SNMP Methods
        
        /// <summary>
        /// addHandlers
        /// </summary>
        private void addHandlers()
        {
			// Called from the constructor and again after ChangeTarget(string) builds a new
			// manager, which starts with no subscribers.
			try
			{
				if (m_CLManger != null)
					{
                        m_CLManger.RequestResponse += new EventHandler<ResponseEventArgs>(SNMP_Response);
                        m_CLManger.RequestFailure += new EventHandler<ResponseEventArgs>(SNMP_Failure);
					}
			}
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void removeHandlers()
        {
			// Removing a fresh delegate instance works because delegate equality compares target
			// and method; removing a handler that was never added does nothing.
			try
			{
               if (m_multiRequestsController != null)
                   {
                        m_multiRequestsController.MultiRequestsResponse -= new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(MultiRequestsResponseHandler);
                        m_multiRequestsController.MultiReportProgress -= new EventHandler(MultiReportProgressHandler);
                        m_multiRequestsController.MultiResponseFailureEvent -= new EventHandler(MultiResponseFailureEventHandler);

                   }

				if (m_CLManger != null)
					{
                        m_CLManger.RequestResponse -= new EventHandler<ResponseEventArgs>(SNMP_Response);
                        m_CLManger.RequestFailure -= new EventHandler<ResponseEventArgs>(SNMP_Failure);
					}
			}
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// SNMP_Response
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SNMP_Response(object sender, ResponseEventArgs e)
        {
            // Routing order: null results are dropped; the Detection stage goes to
            // DetectionResponse whether synchronous or not; the listed asynch stages go to the
            // table walk; then come the UI, SWU and MultiGetType types. Remaining asynch replies
            // with a known type go to BLAsynchronizedResponse, and synchronous replies wake the
            // waiter. Example: an asynch GET_ACTIVE_ALARMS reply of type UI goes to
            // SNMP_ResponseTable, not AsynchResponseUI.
            try
            {
                // A synchronous reply with null Results also returns here, so it does not release
                // m_pool.
                if (e.Results == null)
                {
                    return;
                }

                // Checked before the asynch flag, so a synchronous detection reply never reaches
                // m_pool either.
                if (e.QueryStage == GlobalConsts.eQueryStages.Detection)
                {
                    if (DetectionResponse != null)
                    {
                        DetectionResponse(this, e);
                    }

                    return;
                }

                if (e.IsAsynch)
                {
                    // Only these query stages (the ones GetSubTreeAsynch's callers walk with) are
                    // treated as table walks; any other asynchronous stage falls through to routing
                    // by business-logic type.
                    if (e.QueryStage == GlobalConsts.eQueryStages.NetStatusNextGet ||
                        e.QueryStage == GlobalConsts.eQueryStages.GET_TABLE_CPM ||
                        e.QueryStage == GlobalConsts.eQueryStages.eActiveAlarmsDataUpdated ||
                        e.QueryStage == GlobalConsts.eQueryStages.GET_ACTIVE_ALARMS ||
                        e.QueryStage == GlobalConsts.eQueryStages.GetRFInfoNetworksListPerSub ||
                        e.QueryStage == GlobalConsts.eQueryStages.GetRFInfoNetworksListPerBand ||
                        e.QueryStage == GlobalConsts.eQueryStages.GetBlackList_D2D ||
                        e.QueryStage == GlobalConsts.eQueryStages.INTERFACE ||
                        e.QueryStage == GlobalConsts.eQueryStages.ACTIVEALARM_ROOT_TABLE ||
                        e.QueryStage == GlobalConsts.eQueryStages.ACTIVEALARMS_TABLE ||
                        e.QueryStage == GlobalConsts.eQueryStages.NextScannedNetworkTableGet ||
                        e.QueryStage == GlobalConsts.eQueryStages.NextPPPTunnelInfoTableGet ||
                        e.QueryStage == GlobalConsts.eQueryStages.PerformanceTableGet ||
                        e.QueryStage == GlobalConsts.eQueryStages.WinTraxDataExtenderNextGet ||
                        e.QueryStage == GlobalConsts.eQueryStages.WinTraxDataMonitoringNextGet
                        )
                        {
                            SNMP_ResponseTable(sender, e);
                            return;
                        }
                }
                // These three types are matched before the asynch test, so a reply of any of them
                // never updates the synchronous fields or releases m_pool.
                if (e.BLType == GlobalConsts.eBusinessLogicTypes.UI)
                {
                    if (AsynchResponseUI != null)
                    {
                        AsynchResponseUI(this, e);    //UI aysnch
                    }
                    return;
                }
                else if (e.BLType == GlobalConsts.eBusinessLogicTypes.SWU)
                {
                    if (AsynchResponseSWU != null)
                    {
                        AsynchResponseSWU(this, e);    //SWU aysnch
                    }
                    return;
                }
                else if (e.BLType == GlobalConsts.eBusinessLogicTypes.MultiGetType)
                {
                    // With no controller, MultiGetType replies are dropped.
                    if (m_multiRequestsController != null)
                    {
                        m_multiRequestsController.SNMP_Response(sender, e);
                    }

                    return;
                }

                if (e.IsAsynch)
                {
                    // An asynch reply of type Unknown (as sent by SetBroadCastToTarget) raises no
                    // event.
                    if (e.BLType != GlobalConsts.eBusinessLogicTypes.Unknown)
                            {
                                if (BLAsynchronizedResponse != null)
                                {
                                    BLAsynchronizedResponse(this, e);   //BL aysnch 
                                }
                            }

                }
                else //synch
                {
                    // The previous collection is emptied, then the field is pointed at the reply's
                    // own collection. Results and error must both be written before Release so
                    // that the woken caller reads this reply.
                    m_lastResultsAsynchRequest.Clear();
                    m_lastResultsAsynchRequest = e.Results;
                    m_lastSNMPError = e.ErrorStatus;
                    // If the count is already 1 (a second synchronous reply with no waiter),
                    // Release throws SemaphoreFullException, which the catch below logs.
                    m_pool.Release();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void SNMP_Failure(object sender, ResponseEventArgs e)
        {
            // Routing: MultiGetType goes to the controller, and UI and SWU become NoResponse
            // events. Every other failure clears the last results, wakes a synchronous waiter and
            // raises an event by severity. The catch raises BLMajorFailure on any exception, so
            // listeners still learn the target is unreachable.
            try
            {
                if (e.BLType == GlobalConsts.eBusinessLogicTypes.MultiGetType)
                {
                    if (m_multiRequestsController != null)
                    {
                        m_multiRequestsController.SNMP_Failure(sender, e);
                    }

                    return;
                }

                if (e.BLType == GlobalConsts.eBusinessLogicTypes.UI)
                {
                    if (NoResponseUI != null)
                    {
                        // The status is always SNMPERR_NoResponse, whatever e.ErrorStatus holds.
                        NoResponseUI(this, new NoResponseEventArgs(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoResponse, e.Results, e.Community, e.BLType, e.QueryStage,
                            e.RemoteIPEndPoint, e.CommunityString, e.Id, e.SessionID, e.SnmpUserName, e.SnmpPassword) { SnmpMode = e.SnmpMode });
                    }
                    return;
                }
                else if (e.BLType == GlobalConsts.eBusinessLogicTypes.SWU)
                {
                    if (NoResponseSWU != null)
                    {
                        NoResponseSWU(this, new NoResponseEventArgs(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoResponse, e.Results, e.Community, e.BLType, e.QueryStage,
                            e.RemoteIPEndPoint, e.CommunityString, e.Id, e.SessionID, e.SnmpUserName, e.SnmpPassword) { SnmpMode = e.SnmpMode });
                    }
                    return;
                }

                // Runs for asynch failures too, so a GetData woken by a failure copies no
                // variables.
                m_lastResultsAsynchRequest.Clear();

                // The inner catch swallows a failed Release so that the severity events below
                // still fire.
                try
                {
                    if (!e.IsAsynch)
                    {
                        // The waiting call returns this status, so SetVariableOnTarget yields
                        // false and GetData returns it with no results.
                        m_lastSNMPError = e.ErrorStatus;
                        m_pool.Release();
                    }
                }
                catch (Exception)
                {
                    // ignore ex
                }
                // Minor failures report a missing response; major failures, and the keep-alive
                // failures the manager reports as Response, report the community and endpoint so
                // listeners can treat the target as lost. Other severities raise nothing.
                switch (e.Severity)
					 {
						 case GlobalConsts.eFails.EMinor:
							 if (BLNoResponse != null)
							 {
                                 BLNoResponse(this, new NoResponseEventArgs(GlobalConsts.ErrorStatusSNMP.SNMPERR_NoResponse, e.Results, e.Community, e.BLType, e.QueryStage,
                                     e.RemoteIPEndPoint, e.CommunityString, e.Id, e.SessionID, e.SnmpUserName, e.SnmpPassword) { SnmpMode = e.SnmpMode });
							 }
							 break;
						 case GlobalConsts.eFails.Response:
						 case GlobalConsts.eFails.EMajor:
							 if (BLMajorFailure != null)
							 {
                                 BLMajorFailure(this, new MajorFailureEventArgs(e.Community, e.RemoteIPEndPoint));
							 }
							 break;
					 }
            }
            catch (Exception ex)
            {
                // Raised before logging, for exceptions from both the routing and the event
                // handlers above.
                if (BLMajorFailure != null)
                {
                    BLMajorFailure(this, new MajorFailureEventArgs(e.Community, e.RemoteIPEndPoint));
                }

                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// SNMP_ResponseTable
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void SNMP_ResponseTable(object sender, ResponseEventArgs e)
        {
            // One step of an asynchronous walk started by GetSubTreeAsynch. A reply either
            // continues the walk, storing a row and requesting get-next from the returned IDs, or
            // ends it. Ending raises TableAsynchResponse with the accumulated rows. Listeners
            // receive m_lastResultTable itself, which is cleared as soon as the event returns, so
            // they must copy what they keep. An empty Results throws at Results[0]; the catch logs
            // it and no further request is sent.
            try
            {
                string strName = string.Empty;
	            int rowNum = 0;
                SNMPVariables resultTemp = new SNMPVariables();
                
                if (!m_lastTableOID.Equals(e.Results[0].OID))//if the response contains entry not in the current table
                {
                    if (e.Results[0].OID.Contains(m_lastTableOID)) // for speed - take only the last variable requested if its a table walk
                    {
                        resultTemp.Add(e.Results[0]);
                        strName = e.Results[0].ID;
                        // The row number is the last dot component of the ID: "1.2.3.1.7" gives 7.
                        // A non-numeric tail throws FormatException, which the catch logs.
                        rowNum = Convert.ToInt32(strName.Substring(strName.LastIndexOf(".") + 1));
                        
                        if (!m_lastResultTable.ContainsKey(rowNum))
                        {
                            m_lastResultTable.Add(rowNum, resultTemp);
                        }
                    }

                    // Emptying the OID and sending no further get-next ends the walk; the next
                    // GetSubTreeAsynch sets a new base.
                    m_lastTableOID = string.Empty;

                    if (TableAsynchResponse != null)
                    {
                        TableAsynchResponse(this, new ResponseTableEventArgs<Dictionary<int, SNMPVariables>>(m_lastResultTable, e));
                    }
                    m_lastResultTable.Clear();
                   
                    return;
                }

                // The returned IDs become the next get-next request, so the walk advances from the
                // last instances received.
                List<string> nextVariable = new List<string>();

                foreach (SNMPVariable variable in e.Results)
                {
                    resultTemp.Add(variable);
                    strName = variable.ID;
                    nextVariable.Add(strName);
                }
                
                // Every variable of one reply goes into a single row keyed by the last ID: IDs
                // "x.1.5" and "x.2.5" make row 5. A repeated key is logged at INFO level, the row
                // is dropped and the walk continues.
                rowNum = Convert.ToInt32(strName.Substring(strName.LastIndexOf(".") + 1));
                    if (!m_lastResultTable.ContainsKey(rowNum))
                    {
                        m_lastResultTable.Add(rowNum, resultTemp);
                    }
                    else
                    {
                        ErrorLogger.addToLog("An item with the same key has already been added.", "SNMP_ResponseTable()", 
                            LogLevel.INFO);
                    }   

                // The follow-up carries the stage, type, community, session, user name and
                // password of this reply, so its answer routes back here through the same stage
                // check.
                m_CLManger.GetNextData(new SSNMPCommunication
                                            {
                                                BLType = e.BLType,
                                                Variables = nextVariable,
                                                CommunityType = e.Community,
                                                QueryStage = e.QueryStage,
                                                IsAsinc = true,
                                                SessionID = e.SessionID,
                                                SnmpUserName = e.SnmpUserName,
                                                SnmpPassword = e.SnmpPassword
                                            });             
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion SNMP Methods

        #region BL Methods

        public GlobalConsts.ErrorStatusSNMP SetData(SSNMPCommunication communicationVars)
        {
            try
            {
                List<string> variables = new List<string>();
                string strOID, strVar;
                string[] splittedVar;
                foreach (string variable in communicationVars.Variables)
                {
                    splittedVar = variable.Split(PIPE);
                    strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                    strVar = strOID + "." + splittedVar[1];
                    for (int i = 2; i < splittedVar.Length; i++)
                        strVar = strVar + PIPE + splittedVar[i];
                    strVar = strVar + PIPE + m_CLManger.CLMib.SyntaxByOID(strOID);
                    variables.Add(strVar);
                }

                // The caller's original list is emptied, then the property is given the new
                // resolved list.
                communicationVars.Variables.Clear();
                communicationVars.Variables = variables;

                GlobalConsts.ErrorStatusSNMP status = GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError;
                m_CLManger.SetData(communicationVars);
                // Needs a reply routed to the synchronous branch; types that SNMP_Response or
                // SNMP_Failure route elsewhere never release this wait.
                m_pool.WaitOne();
                status = m_lastSNMPError;

                return status;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            
                return GlobalConsts.ErrorStatusSNMP.SNMPERR_GeneralError;
            }
        }

        public void SetDataBytesAsynch(SSNMPCommunication communicationVars)
        {
            // An empty list, or any null or empty entry, sends nothing and reports nothing.
            if (communicationVars.Variables.Count == 0 || communicationVars.Variables.Any(a => string.IsNullOrEmpty(a)))
            {
                return;
            }

            List<string> variables = new List<string>();
            string strOID, strVar;
            string[] splittedVar;
            foreach (string variable in communicationVars.Variables)
            {
                splittedVar = variable.Split(PIPE);
                strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                strVar = strOID + "." + splittedVar[1];
                strVar = strVar + PIPE + m_CLManger.CLMib.SyntaxByOID(strOID);
                variables.Add(strVar);
            }

            communicationVars.Variables.Clear();
            communicationVars.Variables = variables;

            m_CLManger.SetData(communicationVars);
        }

        public void SetDataAsynch(SSNMPCommunication communicationVars)
        {
            // Resolves exactly as SetData but returns without waiting; the outcome arrives through
            // the events chosen by the request's type and flags, and exceptions are only logged.
            try
            {
                List<string> variables = new List<string>();
                string strOID, strVar;
                string[] splittedVar;
                foreach (string variable in communicationVars.Variables)
                {
                    splittedVar = variable.Split(PIPE);
                    strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                    strVar = strOID + "." + splittedVar[1];
                    for (int i = 2; i < splittedVar.Length; i++)
                        strVar = strVar + PIPE + splittedVar[i];
                    strVar = strVar + PIPE + m_CLManger.CLMib.SyntaxByOID(strOID);

                    variables.Add(strVar);
                }
                communicationVars.Variables.Clear();
                // The caller's own list object is refilled, so after the call it holds the
                // resolved strings.
                communicationVars.Variables.AddRange(variables);

                m_CLManger.SetData(communicationVars);
            }
            catch (Exception ex)
            { 
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public GlobalConsts.ErrorStatusSNMP GetData(List<string> p_variables, GlobalConsts.eCommunityType p_communityType,
            GlobalConsts.eBusinessLogicTypes p_BLType, ref SNMPVariables p_queryResults)
        {
            try
            {
                GlobalConsts.ErrorStatusSNMP status = GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError;

                if (p_variables == null || p_variables.Count <= 0)
                {
                    return GlobalConsts.ErrorStatusSNMP.SNMPERR_GeneralError;
                }

                List<string> variables = new List<string>();
                foreach (string variable in p_variables)
                {
                    string[] splittedVar = variable.Split(PIPE);
                    string strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                    if (string.IsNullOrEmpty(strOID))
                    {
                        ErrorLogger.addToLog(splittedVar[0], " : MIB is missing\n");
                        continue;
                    }
                    strOID             = strOID + "." + splittedVar[1];
                    variables.Add(strOID);
                }

                // Emptied before sending so that leftovers from an earlier reply are never
                // returned.
                m_lastResultsAsynchRequest.Clear();
                m_CLManger.GetData(variables, p_communityType, p_BLType, GlobalConsts.eQueryStages.Unknown, 
                                    false, 0, 0);
                m_pool.WaitOne();
                
                // Results are appended to p_queryResults, which is created if null, not replaced.
                foreach (SNMPVariable item in m_lastResultsAsynchRequest)
                {
                    if (p_queryResults == null)
                    {
                        p_queryResults = new SNMPVariables();
                    }
                    p_queryResults.Add(item);
                }
                // This clears the reply's collection, since the field refers to it.
                m_lastResultsAsynchRequest.Clear();
                status = m_lastSNMPError;
                return status;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            
            return GlobalConsts.ErrorStatusSNMP.SNMPERR_GeneralError;
        }

        public int GetDataAsynch(SSNMPCommunication communicationVars)
        {
            try 
            {
                // Returns -1 for an invalid request, a missing manager or an exception; otherwise
                // it returns whatever the manager's GetData returns.
                if (!communicationVars.IsValid() || m_CLManger == null)
                {
                    return -1;
                }

                List<string> variables = new List<string>();

                foreach (string variable in communicationVars.Variables)
                {
                    string[] splittedVar = variable.Split(PIPE);
                    string strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                    if (string.IsNullOrEmpty(strOID))
                    {
                        ErrorLogger.addToLog(splittedVar[0], " : MIB is missing\n");
                        continue;
                    }
                    strOID = string.Format("{0}.{1}", strOID, splittedVar[1]);
                    variables.Add(strOID);
                }
                communicationVars.Variables.Clear();
                communicationVars.Variables.AddRange(variables);
                // Forcing the asynch flag sends the reply down the asynch branches of
                // SNMP_Response, never to m_pool.
                communicationVars.IsAsinc = true;

                return m_CLManger.GetData(communicationVars);
             }
            catch (Exception ex)
            {
                   ErrorLogger.addToLog(ex.StackTrace, ex.Message);
             }

            return -1;
        }

        public void GetSubTreeAsynch(SSNMPCommunication communicationVars)
        {
            // Starts a walk. Names resolve to base OIDs with no index, the first becomes
            // m_lastTableOID, earlier rows are cleared, and get-next is sent for all of them.
            // Continuation needs QueryStage to be one of the stages listed in SNMP_Response. If no
            // name resolves, subTreeVar[0] throws, the catch logs it and nothing is sent.
            try
            {
                if (!communicationVars.IsValid())
                {
                    return;
                }

                string strSubTree = string.Empty;
                List<string> subTreeVar = new List<string>();
                foreach (string variable in communicationVars.Variables)
                {
                    string[] splittedVar = variable.Split(PIPE);
                    strSubTree = m_CLManger.CLMib.GetOID(splittedVar[0]);
                    if (strSubTree.Equals(string.Empty))
                    {
                        ErrorLogger.addToLog("no MIB definition for ", variable);
                        continue;
                    }
                    subTreeVar.Add(strSubTree);
                }
                
                //find next OID that we will expect to get as result from the agent
                m_lastTableOID = subTreeVar[0];//the prefix of GetNextRequest will point to the table begining

                m_lastResultTable.Clear();
                communicationVars.Variables.Clear();
                communicationVars.Variables.AddRange(subTreeVar);
                m_CLManger.GetNextData(communicationVars);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        #endregion BL Methods

        #region Multirequest
        public bool GetMultiRequest(SSNMPMultiCommunication communicationVars)
        {
            // The controller is bound to the manager current at creation. FreeResources disposes
            // it, so after a manager rebuild the next call creates a new one.
            if (m_multiRequestsController == null)
            {
                m_multiRequestsController = new CMultiRequestsController(m_CLManger);
                m_multiRequestsController.MultiRequestsResponse += new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(MultiRequestsResponseHandler);
                m_multiRequestsController.MultiReportProgress += new EventHandler(MultiReportProgressHandler);
                m_multiRequestsController.MultiResponseFailureEvent += new EventHandler(MultiResponseFailureEventHandler);
            }


            // Overwrites whatever host the caller set with the manager's current RemoteHost.
            communicationVars.RemoteHost = m_CLManger.RemoteHost;
            return m_multiRequestsController.GetMultiRequest(communicationVars);
        }

        public void StopMultiRequest(GlobalConsts.eBusinessLogicTypes p_BLType)
        {
            // Stops the run but keeps the controller and its subscriptions for reuse; p_BLType is
            // not consulted.
            if (m_multiRequestsController != null)
            {
                m_multiRequestsController.StopRunning();
            }
        }

        public void DisposeMultiRequest(GlobalConsts.eBusinessLogicTypes p_BLType)
        {
            // Unsubscribes, disposes and nulls the controller, so the next GetMultiRequest builds
            // a fresh one; FreeResources repeats the same steps.
            if (m_multiRequestsController != null)
            {
                Trace.WriteLine(" ***************************  multi was stopped  *************************** ");
                m_multiRequestsController.MultiRequestsResponse -= new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(MultiRequestsResponseHandler);
                m_multiRequestsController.MultiReportProgress -= new EventHandler(MultiReportProgressHandler);
                m_multiRequestsController.MultiResponseFailureEvent -= new EventHandler(MultiResponseFailureEventHandler);
                m_multiRequestsController.Dispose();
                m_multiRequestsController = null;
            }
        }

        private void MultiResponseFailureEventHandler(object sender, EventArgs e)
        {
            // Forwards with the controller as sender, not this adapter.
            if (MultiResponseFailureEvent != null)
            {
                MultiResponseFailureEvent(sender, e);
            }
        }

        private void MultiReportProgressHandler(object sender, EventArgs e)
        {
            if (MultiReportProgress != null)
            {
                MultiReportProgress(sender, e);
            }
        }

        private void MultiRequestsResponseHandler(object sender, ResponseTableEventArgs<Dictionary<int, SNMPVariables>> e)
        {
            // Passed on as is, so listeners receive the controller's own dictionary and arguments.
            if (MultiRequestsResponse != null)
            {
                MultiRequestsResponse(sender, e);
            }
        }
        #endregion Multirequest

        public void SetBroadCastToTarget(string writeCommunity)
        {
            // Sends "OID.0|1|syntax" asynchronously with the given write community and type
            // Unknown. A reply raises nothing; a failure goes through the severity switch in
            // SNMP_Failure.
            try
            {
                List<string> variables = new List<string>();
                string[] splittedVar;
                string strOID, strVar;

                splittedVar = ATTR_BROADCAST_SET.Split(PIPE);
                strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                strVar = strOID + "." + splittedVar[1];
                strVar = strVar + PIPE + splittedVar[2];

                strVar = strVar + PIPE + m_CLManger.CLMib.SyntaxByOID(strOID);
                variables.Add(strVar);

                m_CLManger.SetData(new SSNMPCommunication
                        {
                            Variables = variables,
                            CommunityType = GlobalConsts.eCommunityType.ReadWriteCommunity,
                            CommunityString = writeCommunity,
                            BLType = GlobalConsts.eBusinessLogicTypes.Unknown,
                            IsAsinc = true
                        });
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public bool SetVariableOnTarget(GlobalConsts.eCommunityType p_communityType, string p_snmpVariableToSet)
        {
            // Synchronous single set: null or "" returns false without sending; otherwise it
            // resolves like SetData, waits on m_pool and returns true only for SNMPERR_NoError.
            // Any exception returns false.
            GlobalConsts.ErrorStatusSNMP status = GlobalConsts.ErrorStatusSNMP.SNMPERR_GeneralError;
            List<string> variables = new List<string>();

            try
            {
                if (p_snmpVariableToSet == null || p_snmpVariableToSet.Equals(""))
                {
                    return false;
                }

                string strOID, strVar;
                string[] splittedVar;

                splittedVar = p_snmpVariableToSet.Split(PIPE);
                strOID = m_CLManger.CLMib.GetOID(splittedVar[0]);
                strVar = strOID + "." + splittedVar[1];
                for (int i = 2; i < splittedVar.Length; i++)
                    strVar = strVar + PIPE + splittedVar[i];

                strVar = strVar + PIPE + m_CLManger.CLMib.SyntaxByOID(strOID);
                variables.Add(strVar);
                // Type Unknown with the asynch flag false routes the reply to the synchronous
                // branch, so the wait below is released.
                m_CLManger.SetData(variables, p_communityType, GlobalConsts.eBusinessLogicTypes.Unknown, false);
                m_pool.WaitOne();
                status = m_lastSNMPError;
                if (status == GlobalConsts.ErrorStatusSNMP.SNMPERR_NoError)
                {
                    return true;
                } 
                else
                {
                    return false;
                }
                
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

	    public void ChangeTarget(NMSParams p_NMSParams)
	    {
		    // BLMajorFailure is raised with the new endpoint before the manager changes, and
		    // project type is reset so that it is detected again.
		    if (BLMajorFailure != null)
            {
                BLMajorFailure(this, new MajorFailureEventArgs(GlobalConsts.eCommunityType.ReadWriteCommunity, p_NMSParams.ODUIPENDPoint));
		    }

		    m_CLManger.ProjectType = GlobalConsts.eProjectType.Unknown; // reset project type - after leader changed it must be re detected

            // With no ODU address the manager talks to RemoteHost directly; otherwise RemoteHost
            // is the proxy (see ProxyIPAddress) and only ODUIPAddress is replaced.
            if (m_CLManger.ODUIPAddress == null)
		    {
			    m_CLManger.RemoteHost = p_NMSParams.ODUIPENDPoint;
		    }
		    else
		    {
			    m_CLManger.ODUIPAddress = p_NMSParams.ODUIPENDPoint;
		    }
		
		    m_CLManger.ReadOnlyCommunity = p_NMSParams.ReadCommunity;
		    m_CLManger.ReadWriteCommunity = p_NMSParams.ReadWriteCommunity;
	    }

        public bool ChangeTarget(string ipAddress)
        {
            // Compares text with RemoteHost even when an ODU address is set, and returns false for
            // an unchanged address. An unparsable ipAddress throws FormatException from
            // IPAddress.Parse to the caller.
            if (m_CLManger.RemoteHost.Address.ToString().Equals(ipAddress))
            {
                return false;
            }

            if (m_CLManger.ODUIPAddress == null || string.IsNullOrEmpty(m_CLManger.ODUIPAddress.ToString()))
            {
                // Switching families (IPv4 to IPv6 or back) rebuilds the manager; the same family
                // only swaps RemoteHost and keeps the port.
                if (m_CLManger.RemoteHost.AddressFamily != IPAddress.Parse(ipAddress).AddressFamily)
                {
                    // The port is read first because ODUDefaultPort goes through m_CLManger, which
                    // FreeResources sets to null.
                    int port = ODUDefaultPort;
                    FreeResources();

                    // Rebuilt from the constructor's BLControllerParams as a CLSNMPManager;
                    // FreeResources also disposed any multi-request controller.
                    m_CLManger = new CLSNMPManager(BLControllerParams);
                    m_CLManger.RemoteHost = new IPEndPoint(IPAddress.Parse(ipAddress), port);
                    m_CLManger.StartManager();
                    addHandlers();
                }
                else
                {
                    m_CLManger.RemoteHost = new IPEndPoint(IPAddress.Parse(ipAddress), ODUDefaultPort);
                }
            }
            else
            {
                // In the proxy case only the ODU endpoint changes, keeping the ODU's current port.
                m_CLManger.ODUIPAddress = new IPEndPoint(IPAddress.Parse(ipAddress), ODUDefaultPort);    
            }

            return true;
        }

        public void UpdateControllerParams(SBLControllerParams blControllerParams)
        {
            // Only the manager receives the new params; BLControllerParams keeps the constructor's
            // value, which a later rebuild uses.
            m_CLManger.UpdateControllerParams(blControllerParams);
        }

        public GlobalConsts.eProjectType GetMyProjectType(string objectId)
        {
            return m_CLManger.GetMyProjectType(objectId);
        }

        #region property
        public GlobalConsts.eProjectType ProjectType
        {
            get { return m_CLManger.ProjectType; }
            set { m_CLManger.ProjectType = value; }
        }

        /// <summary>
        /// Address of the end device: the ODU address when set, otherwise RemoteHost.
        /// </summary>
        public string IpAddress
        {
            get
            {
                    if (m_CLManger.ODUIPAddress == null)
                    {
                        return m_CLManger.RemoteHost.Address.ToString();
                    }
                    return m_CLManger.ODUIPAddress.Address.ToString();
            }
        }

        /// <summary>
        /// Port of the same endpoint as IpAddress; ChangeTarget keeps it when it moves to a new
        /// address.
        /// </summary>
        public int ODUDefaultPort
        {
            get
            {
                if (m_CLManger.ODUIPAddress == null)
                {
                    return m_CLManger.RemoteHost.Port;
                }

                return m_CLManger.ODUIPAddress.Port;
            }
        }
        /// <summary>
        /// Empty when the manager talks directly; otherwise the proxy's RemoteHost address.
        /// </summary>
        public string ProxyIPAddress
        {
            get
            {
                if (m_CLManger.ODUIPAddress == null)
                {
                    return string.Empty;
                }

                return m_CLManger.RemoteHost.Address.ToString();
            }
        }

        public ArrayList AlarmsIDs
        {
            get { return m_CLManger.AlarmsIDs; }
        }
        public string Prefix
        {
            get { return m_CLManger.Prefix; }
        }

        public IMIBServices Mib
        {
            get { return m_CLManger.CLMib; }
        }

        public SBLControllerParams BLControllerParams { get; private set; }

        public int ShortInterval
        {
            get
            {
				return m_CLManger.ShortInterval;
            }
            set
            {
				m_CLManger.ShortInterval = value;
            }
        }

        public int BackgroundInterval
        {
            get { return m_CLManger.BackgroundInterval; }
            set { m_CLManger.BackgroundInterval = value; }
        }

       
        public int MaxNumberOfRetries
        {
            get { return m_CLManger.MaxNumberOfRetries; }
            set { m_CLManger.MaxNumberOfRetries = value; }
        }

        public int NumberOfSimultaneousPackets
        {
            get { return m_CLManger.NumberOfSimultaneousPackets; }
            set { m_CLManger.NumberOfSimultaneousPackets = value; }
        }

        public string ReadOnlyCommunity
        { get { return m_CLManger.ReadOnlyCommunity; } set { m_CLManger.ReadOnlyCommunity = value; } }

        /// <summary>
        /// True when read-only is forced or no write community is set; a null ReadWriteCommunity
        /// throws NullReferenceException here.
        /// </summary>
        public bool ReadOnlyMode
        {
            get
            {
                return m_CLManger.TempReadOnly || m_CLManger.ReadWriteCommunity.Equals(string.Empty);
            }
        }

        public string ReadWriteCommunity
        { get { return m_CLManger.ReadWriteCommunity; } set { m_CLManger.ReadWriteCommunity = value; } }

        public string TrapCommunity
        { get { return m_CLManger.TrapCommunity; } set { m_CLManger.TrapCommunity = value; } }

        public bool TempReadOnly
        {
            get { return m_CLManger.TempReadOnly; }
            set { m_CLManger.TempReadOnly = value; }
        }

        public string ObjectID2K
        {
            get { return m_CLManger.ObjectID2K; }
        }

		#endregion property

		#region FreeResources

     /// <summary>
     /// FreeResources
     /// </summary>        
		private void FreeResources()
		{
			// Handlers are removed first so that no reply is routed into a half-released adapter.
			// Then the controller and the manager are disposed and set to null.
			try
			{
                removeHandlers();

                if (m_multiRequestsController != null)
                {
                    m_multiRequestsController.MultiRequestsResponse -= new EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>>(MultiRequestsResponseHandler);
                    m_multiRequestsController.MultiReportProgress -= new EventHandler(MultiReportProgressHandler);
                    m_multiRequestsController.MultiResponseFailureEvent -= new EventHandler(MultiResponseFailureEventHandler);
                    m_multiRequestsController.Dispose();
                    m_multiRequestsController = null;
                }

                if (m_CLManger != null)
                {
                    m_CLManger.Dispose();
                    m_CLManger = null;
                }
			}
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
		}

      #endregion FreeResources

        #region Events
        
        /// <summary>
        /// Raised for Detection-stage replies, synchronous or asynchronous.
        /// </summary>
        public event EventHandler<ResponseEventArgs> DetectionResponse;

        /// <summary>
        /// event handler for async replies from the management system
        /// the reply will be sent to the object subscribed to the event accoring to the request BLID
        /// </summary>
        public event EventHandler<ResponseEventArgs> BLAsynchronizedResponse;

        /// <summary>
        /// Support sending async req from the UI - we cannot use the BLAsynchronizedResponse event,
        /// because its managed by the BLAddresser
        /// </summary>
        public event EventHandler<ResponseEventArgs> AsynchResponseUI;
        /// <summary>
        /// Raised for SWU-typed replies, synchronous or asynchronous.
        /// </summary>
        public event EventHandler<ResponseEventArgs> AsynchResponseSWU;

        /// <summary>
        /// Raised for EMajor and Response failures, for exceptions inside SNMP_Failure, and by
        /// ChangeTarget(NMSParams).
        /// </summary>
        public event EventHandler<MajorFailureEventArgs> BLMajorFailure;

        /// <summary>
        /// Raised for EMinor failures whose type is not UI, SWU or MultiGetType.
        /// </summary>
        public event EventHandler<NoResponseEventArgs> BLNoResponse;
        /// <summary>
        /// UI and SWU failures, always reported as SNMPERR_NoResponse.
        /// </summary>
        public event EventHandler<NoResponseEventArgs> NoResponseUI;
        public event EventHandler<NoResponseEventArgs> NoResponseSWU;

        /// <summary>
        /// Events From Asynch Table Request
        /// </summary>
        public event EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> TableAsynchResponse;
        
        /// <summary>
        /// Event from the Multi get object (the event from the constroller will be passed on as is)
        /// </summary>
        public event EventHandler MultiReportProgress;

       
        /// <summary>
        /// Forwarded from the controller with the controller as sender.
        /// </summary>
        public event EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> MultiRequestsResponse;

        /// <summary>
        /// Forwarded from the controller unchanged.
        /// </summary>
        public event EventHandler MultiResponseFailureEvent; 
        #endregion Events
    }
}
