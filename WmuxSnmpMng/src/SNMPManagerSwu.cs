/*
 * Sends SNMP get and set requests through the Dart SNMP library and hands the replies to the base
 * manager. SetData and GetData fill any missing community type, community string, remote host and
 * SNMPv3 credentials into the caller's SSNMPCommunication. They then build a message tagged with a
 * RequestInfo and start GetResponses on a Dart slave thread, passing a RequestEntry as state.
 * GetResponses registers the entry in m_requestMessages under _lockObject, waits for the reply and
 * marshals it to m_dartManager. StartManager creates that dictionary, so it has to run before any
 * request is sent, or the Add in GetResponses fails.
 */
using System;
using System.Net;
using System.Text;
using System.Timers;
using System.Security.Permissions;
using System.Runtime.InteropServices;
using System.Collections.Generic;

using Caliburn.Micro;

using WmuxCommonCS;
using WmuxDALIntefaces;

using DSnmp = Dart.Snmp;

namespace WmuxSnmpMng
{
	/// <summary>
	/// Supplies the transport part of CLSNMPManager; community lookups, RequestCounter, the timer
	/// handler and the failure events are inherited.
	/// </summary>
	internal class SNMPManagerSwu : CLSNMPManager
	{
        public SNMPManagerSwu(SBLControllerParams blControllerParams)
        : base(blControllerParams)
        {
        }

		/// <summary>
		/// Each call assigns a fresh dictionary, discarding pending entries. The timer raises
		/// m_requestsTimer_Elapsed every 100 ms on a thread-pool thread.
		/// </summary>
		public override void StartManager()
		{
            addHandlers();
			m_requestMessages = new Dictionary<int, RequestEntry>(17);
			m_requestsTimer = new System.Timers.Timer(100d);
            m_requestsTimer.Elapsed += new ElapsedEventHandler(m_requestsTimer_Elapsed);
			m_requestsTimer.Start();
		}

        /// <summary>
        /// Returns once the slave thread is started; the reply is dealt with later in GetResponses.
        /// </summary>
        internal override void SetData(SSNMPCommunication communicationVars)
		{
            DSnmp.SetMessage messageToSend = new DSnmp.SetMessage();
            try
            {
                communicationVars.IsValid();

                // Defaults resolve in this order because the string lookup needs the type. An
                // Undefined type is first derived from the supplied string, then an empty string
                // is looked up from that type and the session. These writes change the caller's
                // object.
                if (communicationVars.CommunityType == GlobalConsts.eCommunityType.Undefined)
                {
                    communicationVars.CommunityType = GetWriteCommunityType(communicationVars.CommunityString);
                }

                if (string.IsNullOrEmpty(communicationVars.CommunityString))
                {
                    communicationVars.CommunityString = GetWriteCommunityString(communicationVars.CommunityType, communicationVars.SessionID);
                }

                if (communicationVars.RemoteHost == null)
                {
                    communicationVars.RemoteHost = m_remoteIPEndPoint;
                }

                DSnmp.SnmpVersion snmpVersion = DSnmp.SnmpVersion.One;
                if (communicationVars.SnmpMode == GlobalConsts.SnmpMode.SnmpV3)
                {
                    // A v3 request without a user name falls back to user "admin" with the
                    // community string as password; the password is filled only in that case.
                    if (string.IsNullOrEmpty(communicationVars.SnmpUserName))
                    {
                        communicationVars.SnmpUserName = "admin";
                        communicationVars.SnmpPassword = communicationVars.CommunityString;
                    }
                    snmpVersion = DSnmp.SnmpVersion.Three;
                    messageToSend.Security = GetV3Security(communicationVars);
                }

                // This Id is the key GetResponses uses in m_requestMessages, so a repeated Id
                // makes that Add throw.
                messageToSend.Id = RequestCounter;
                messageToSend.Version = snmpVersion;
                messageToSend.Tag = new RequestInfo(communicationVars);
                messageToSend.Community = communicationVars.CommunityString;

                FillSetVariables(communicationVars, messageToSend);

                RequestEntry re = new RequestEntry(messageToSend, communicationVars.RemoteHost);
                // The slave endpoint is built only from the remote host's address family, so its
                // socket matches IPv4 or IPv6; the RequestEntry becomes GetResponses' state
                // argument.
                m_dartManager.Start(new DSnmp.SlaveThreadStart(GetResponses), new DSnmp.IPEndPoint(communicationVars.RemoteHost.AddressFamily), re);
            }
            catch (Exception ex)
            {
                // Errors raised before sending become an SNMPOperations failure event, carrying
                // whatever variables were already added and the caller's IsAsinc flag, and are
                // then logged.
                ResponseEventArgs responseEventArgs = new ResponseEventArgs(
                        GlobalConsts.ErrorStatusSNMP.SNMPOperations, 
                        this.ConvertSNMPVariables(messageToSend.Variables), 
                        communicationVars.CommunityType, 
                        GlobalConsts.eBusinessLogicTypes.Undefined, 
                        GlobalConsts.eQueryStages.None,
                        communicationVars.IsAsinc, 
                        communicationVars.PacketIndex,
                        communicationVars.PacketTotal,
                        communicationVars.RemoteHost, 
                        communicationVars.CommunityString, 
                        messageToSend.Id, 
                        GlobalConsts.eFails.None,
                        communicationVars.SessionID,
                        communicationVars.SnmpUserName,
                        communicationVars.SnmpPassword);

                OnRequestFailure(responseEventArgs);
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
		}

        /// <summary>
        /// Returns the message Id that will identify the reply, or -1 when building or starting the
        /// request throws.
        /// </summary>
        internal override Int32 GetData(SSNMPCommunication communicationVars)
		{
            DSnmp.GetMessage messageToSend = new DSnmp.GetMessage();
            try
            {
                communicationVars.IsValid();

                if (communicationVars.CommunityType == GlobalConsts.eCommunityType.Undefined)
                {
                    communicationVars.CommunityType = GetReadCommunityType(communicationVars.CommunityString);
                }

                if (string.IsNullOrEmpty(communicationVars.CommunityString))
                {
                    communicationVars.CommunityString = GetReadCommunityString(communicationVars.CommunityType, communicationVars.SessionID);
                }

                if (communicationVars.RemoteHost == null)
                {
                    communicationVars.RemoteHost = m_remoteIPEndPoint;
                }

                DSnmp.SnmpVersion snmpVersion = DSnmp.SnmpVersion.One;
                if (communicationVars.SnmpMode == GlobalConsts.SnmpMode.SnmpV3)
                {
                    if (string.IsNullOrEmpty(communicationVars.SnmpUserName))
                    {
                        communicationVars.SnmpUserName = "admin";
                        communicationVars.SnmpPassword = communicationVars.CommunityString;
                    }
                    snmpVersion = DSnmp.SnmpVersion.Three;
                    messageToSend.Security = GetV3Security(communicationVars);
                }

                messageToSend.Id = RequestCounter;
                messageToSend.Version = snmpVersion;
                messageToSend.Tag = new RequestInfo(communicationVars);
                messageToSend.Community = communicationVars.CommunityString;

                // Each entry is an OID string turned into a variable with no value, as a get
                // request carries.
                foreach (string variable in communicationVars.Variables)
                {
                    messageToSend.Variables.Add(new DSnmp.Variable(variable));
                }

                RequestEntry re = new RequestEntry(messageToSend, communicationVars.RemoteHost);
                m_dartManager.Start(new DSnmp.SlaveThreadStart(GetResponses), new DSnmp.IPEndPoint(communicationVars.RemoteHost.AddressFamily), re);

                // Secrets are logged as "***"; logging happens only after the request thread has
                // started.
                GlobalMethods.Log("GetData Function: ", false);
                GlobalMethods.Log("CommunicationVars : SessionID:" + communicationVars.SessionID, false);
                GlobalMethods.Log("                    CommunityString:" + "***", false);
                GlobalMethods.Log("                    CommunityType:" + communicationVars.CommunityType, false);
                GlobalMethods.Log("                    SnmpMode:" + communicationVars.SnmpMode, false);
                if (communicationVars.SnmpMode == GlobalConsts.SnmpMode.SnmpV3)
                {
                    GlobalMethods.Log("                    AuthMode:" + communicationVars.AuthMode, false);
                    GlobalMethods.Log("                    SnmpUserName:" + communicationVars.SnmpUserName, false);
                    GlobalMethods.Log("                    SnmpPassword:" + "***", false);
                }
                GlobalMethods.Log("                    QueryStage:" + communicationVars.QueryStage, false);

                return re.SNMPRequestMessage.Id;
            }
            catch (Exception ex)
            {
                // Unlike SetData, this failure carries no variables and always marks the request
                // asynchronous.
                ResponseEventArgs responseEventArgs = new ResponseEventArgs(
                        GlobalConsts.ErrorStatusSNMP.SNMPOperations, 
                        null, 
                        communicationVars.CommunityType, 
                        GlobalConsts.eBusinessLogicTypes.Undefined, 
                        GlobalConsts.eQueryStages.None, 
                        true,
                        communicationVars.PacketIndex,
                        communicationVars.PacketTotal,
                        communicationVars.RemoteHost, 
                        communicationVars.CommunityString, 
                        messageToSend.Id, 
                        GlobalConsts.eFails.None,
                        communicationVars.SessionID,
                        communicationVars.SnmpUserName,
                        communicationVars.SnmpPassword);

                OnRequestFailure(responseEventArgs);
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return -1;
            }
        }

		/// <summary>
		/// Runs on a Dart slave thread for each request, with state being the RequestEntry from
		/// SetData or GetData; it leaves at once if the manager has been cleared.
		/// </summary>
		private void GetResponses(DSnmp.ManagerSlave slave, object state)
		{
			try
			{
                if (m_dartManager == null)
                {
                    return;
                }

                slave.Socket.ReceiveTimeout = m_TimeOutShort;
                slave.Socket.SendTimeout = m_TimeOutShort;

				RequestEntry re = state as RequestEntry;
				// The entry is timestamped and registered before sending, so it sits in
				// m_requestMessages while the reply is awaited; the lock guards the dictionary
				// shared by concurrent slave threads.
				re.TimeStamp = DateTime.Now;

				lock (_lockObject)
				{
					m_requestMessages.Add(re.SNMPRequestMessage.Id, re);
				}
                GlobalMethods.Log("Send message Id: " + re.SNMPRequestMessage.Id, true);

                DSnmp.ResponseMessage response = slave.GetResponse(re.SNMPRequestMessage, re.RemoteIPEndPoint);
                // The response goes back with the same state object, so the receiver can match it
                // to its RequestEntry.
                m_dartManager.Marshal(new DSnmp.MessageBase[] { response }, (string)null, state);
			}
			catch (Exception e)
			{
                if (m_dartManager != null)
                {
                    // Socket exceptions, which include receive timeouts, are only logged; other
                    // errors are wrapped and marshalled, unless the manager has become null.
                    if (!(e is System.Net.Sockets.SocketException))
                    {
                        m_dartManager.Marshal(new Exception("Error in dart occurred: " + e.Message, e));
                    }
                }
                GlobalMethods.Log("Error in dart occurred: " + e.Message, false);
			}
		}

		/// <summary>
		/// Settings implementing IRuntimeSettings override the per-request mode; null or other
		/// settings fall back to communicationVars.AuthMode. Any mode other than Md5 maps to SHA-1.
		/// </summary>
		private DSnmp.AuthenticationProtocol GetAuthMode(SSNMPCommunication communicationVars, ISwuSettings settings)
		{
			DSnmp.AuthenticationProtocol res;

			if (settings is IRuntimeSettings)
			{
				res = ((settings as IRuntimeSettings).AuthenticationMode == GlobalConsts.AuthenticationMode.Md5)
						? DSnmp.AuthenticationProtocol.Md5
						: DSnmp.AuthenticationProtocol.Sha1;
			}
			else
			{
				res = (communicationVars.AuthMode == GlobalConsts.AuthenticationMode.Md5)
						? DSnmp.AuthenticationProtocol.Md5
						: DSnmp.AuthenticationProtocol.Sha1;
			}

			return res;
		}

		/// <summary>
		/// Same precedence as GetAuthMode; any mode other than Des56 maps to AES-128.
		/// </summary>
		private DSnmp.PrivacyProtocol GetPrivacyMode(SSNMPCommunication communicationVars, ISwuSettings settings)
		{
			DSnmp.PrivacyProtocol res;

            if (settings is IRuntimeSettings)
			{
				res = ((settings as IRuntimeSettings).PrivacyMode == GlobalConsts.SnmpV3PrivacyMode.Des56)
								? DSnmp.PrivacyProtocol.Des
								: DSnmp.PrivacyProtocol.Aes128;

			}
			else
			{
				res = (communicationVars.PrivacyMode == GlobalConsts.SnmpV3PrivacyMode.Des56)
								? DSnmp.PrivacyProtocol.Des
								: DSnmp.PrivacyProtocol.Aes128;
			}

			return res;
		}
		
		/// <summary>
		/// ISwuSettings is resolved from the Caliburn.Micro IoC container on each call. One
		/// SnmpPassword serves as both the authentication and the privacy password.
		/// </summary>
		private DSnmp.Security GetV3Security(SSNMPCommunication communicationVars)
		{
			ISwuSettings swuSettings = IoC.Get<ISwuSettings>();
			DSnmp.AuthenticationProtocol authProtocol = GetAuthMode(communicationVars, swuSettings);
			DSnmp.PrivacyProtocol privacyProtocol = GetPrivacyMode(communicationVars, swuSettings);

			DSnmp.Security security = new DSnmp.Security
				{
					Username = communicationVars.SnmpUserName,
					AuthenticationPassword = communicationVars.SnmpPassword,
					AuthenticationProtocol = authProtocol,
					PrivacyPassword = communicationVars.SnmpPassword,
					PrivacyProtocol = privacyProtocol,
					ContextName = GetContextName(communicationVars.CommunityString, communicationVars.CommunityType)
				};

			return security;
		}

        /// <summary>
        /// The context name is empty unless the community is remote or a session. A Remote type, or
        /// a string ending in REMOTE_POSTFIX, gets the ASCII bytes of REMOTE; this test runs before
        /// the Session check. A Session community takes the text from one character after the first
        /// REMOTE_POSTFIX match; if the postfix is absent, IndexOf gives -1 and the whole string is
        /// used.
        /// </summary>
        private byte[] GetContextName(string community, GlobalConsts.eCommunityType communityType)
        {
            byte[] result = new byte[0];
            if (community.EndsWith(REMOTE_POSTFIX) || communityType == GlobalConsts.eCommunityType.Remote) 
            {
                result = Encoding.ASCII.GetBytes(REMOTE);
            }
            else if (communityType == GlobalConsts.eCommunityType.Session)
            {
                result = Encoding.ASCII.GetBytes(community.Substring(community.IndexOf(REMOTE_POSTFIX) + 1));
            }
            return result;
        }

        /// <summary>
        /// Local gives "0", Session gives the text after the first REMOTE_POSTFIX, and any other
        /// type gives "-1". The ref string is read here but never changed.
        /// </summary>
        protected override string GetSessionIdFromCommunity(GlobalConsts.eCommunityType p_communityType, ref string p_communityString) 
        {
            string sesionId;

            if (p_communityType == GlobalConsts.eCommunityType.Local) 
            {
                sesionId = "0";
            }
            else if (p_communityType == GlobalConsts.eCommunityType.Session)
            {
                string ending = REMOTE_POSTFIX;
                sesionId = p_communityString.Substring(p_communityString.IndexOf(ending) + ending.Length);
            }
            else 
            {
                sesionId = "-1";
            }
            
            return sesionId;
        }

	}
}
