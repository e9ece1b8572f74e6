using System;
using System.Collections;
using System.Diagnostics;
using System.Net;
using Dart.Snmp;

using WmuxCommonCS;
using MultiServiceStarter;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    #region CSnmpManager

    /// <summary>
    /// This class represents the SNMPManager and is responsible for managing Traps.
    /// </summary>
    public abstract class CTrapCatcher : ITrapCatcher
    {
        #region Members

        protected GlobalConsts.eProjectType m_ProjectType;
        protected string m_Local = string.Empty;
        protected string m_Remote = string.Empty;
        protected string m_LocalIP = string.Empty;
        protected string m_RemoteIP = string.Empty;
        protected readonly string ODU_DEFAULT_NAME = GlobalResource.frmCnfgMilRTTxt_lblPort3;
        protected string m_prefix;
        protected static CTrapCatcher m_instance;
        protected bool m_isStarted=false;
        protected Manager m_DartManager;
        //if trap row 2 (or the oid) is not started by m_prefix
        //but is started by m_prefix with BDU_PREFIX instead of 1000, we suppose that trap it's BDU trap 
        protected const string BDU_PREFIX = "7300";
        #endregion

        #region Events
        /// <summary>
        /// Represents the method that will handle RecievedTrap events.
        /// </summary>
        public event RecievedTrapEventHandler RecievedTrap;
        public event EventHandler<ResponseTrapEventArgs> RecievedTrapMesage;
        #endregion

        #region Public Methods

        /// <summary>
        /// Stop "TrapCatcher" thread.
        /// </summary>
        public abstract void StopServer();
        public abstract bool StartServer(int port);

        public void UpdateTrapService(string user, string password, string authProtocol, string privProtocol)
        {
            string message = string.Empty;
            bool updated = ServiceStarter.WinSnmpHelper.UpdateTrapService(user, password, authProtocol, privProtocol, out message, -1);
            ErrorLogger.addToLog(message, string.Empty, updated? LogLevel.Notice : LogLevel.Error);
        }

        public string Local
        {
            set { m_Local = value; }
        }

        public string Remote
        {
            set { m_Remote = value; }
        }

        public string LocalIP
        {
            set { m_LocalIP = value; }
        }

        public string RemoteIP
        {
            set { m_RemoteIP = value; }
        }

        public GlobalConsts.eProjectType ProjectType
        {
            set { m_ProjectType = value; }
        }

        /// <summary>
        /// The setter appends ".1000", so m_prefix always ends in that segment; the BDU checks
        /// below rely on replacing "1000" with BDU_PREFIX to build the indoor-unit prefix.
        /// </summary>
        public string Prefix
        {
            // Example: value "1.3.6.1.4.1.4458" gives m_prefix "1.3.6.1.4.1.4458.1000", and the
            // BDU prefix becomes "1.3.6.1.4.1.4458.7300".
            set { m_prefix = value + ".1000"; }
        }
        #endregion

        #region Home methods

        /// <summary>
        /// Dispose the "CTrapCatcher" object.
        /// </summary>
        protected void Dispose()
        {
            try
            {
                // Reads the started flag from the shared singleton, so m_instance must be set
                // before Dispose is called.
                if (m_instance.m_isStarted)
                {
                    StopServer();
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Clear the "CTrapCatcher" object.
        /// </summary>
        public void ClearTrapCatcher()
        {
            // Disposing stops the server if it is running; the singleton is then cleared so the
            // next GetInstance builds a fresh catcher.
            if (m_instance != null)
            {
                m_instance.Dispose();
                m_instance = null;
            }
        }

        /// <summary>
        /// Gets the location (e.g. Local) according to the sender IP address and community.
        /// 
        /// If the sender IP is the local IP address, then check if the community is 'public-bru4097'/remote in order to classify the trap as remote if the local agent is the remote itself.
        /// Else, the sender IP is the remote IP address, then check if the community is 'public-bru4097' in order to classify the trap as local if the remote is the local agent.
        /// </summary>
        /// <param name="ipAddress">The sender IP address.</param>
        /// <param name="community">The sender community.</param>
        /// <returns>The trap's location.</returns>
        protected string Location(string ipAddress, string community)
        {
            try
            {
                // The same community test gives opposite answers depending on which end sent the
                // trap: a "-remote" community from the local IP names the remote end, and from the
                // remote IP names the local end.
                if (ipAddress == m_LocalIP)
                {
                    if (community == "public-bru4097" || community.EndsWith("-remote"))
                    {
                        // An unset name is replaced by ODU_DEFAULT_NAME and stored, so later calls
                        // return the stored default.
                        if (m_Remote == string.Empty)
                            m_Remote = ODU_DEFAULT_NAME;

                        return m_Remote;
                    }
                    else
                    {
                        if (m_Local == string.Empty)
                            m_Local = ODU_DEFAULT_NAME;

                        return m_Local;
                    }
                }
                else if (ipAddress == m_RemoteIP)
                {
                    if (community == "public-bru4097" || community.EndsWith("-remote"))
                    {
                        if (m_Local == string.Empty)
                            m_Local = ODU_DEFAULT_NAME;

                        return m_Local;
                    }
                    else
                    {
                        if (m_Remote == string.Empty)
                            m_Remote = ODU_DEFAULT_NAME;

                        return m_Remote;
                    }
                }
                else
                {
                    // A sender that matches neither configured IP still gets a location, never an
                    // empty string.
                    return ODU_DEFAULT_NAME;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return ODU_DEFAULT_NAME;
            }
        }

        /// <summary>
        /// Reverse IP segments order for bug in SNMP TRAP service
        /// </summary>
        /// <param name="originIp">Origin IP string</param>
        /// <returns>Reversed IP string</returns>
		private static string ReverseSenderIp(string originIp)
        {
            var ipSegments = originIp.Split('.');
            if (ipSegments.Length != 4)
                return originIp;
            return string.Format("{0}.{1}.{2}.{3}", ipSegments[3], ipSegments[2], ipSegments[1], ipSegments[0]);
        }

        /// <summary>
        /// Arrange the received trap into a string.
        /// </summary>
        /// <param name="agentAddress">The sender IP address.</param>
        /// <param name="p_community">The community name.</param>
        /// <param name="p_trapRows">The trap's contents.</param>
        protected void TrapTreatment(string agentAddress, string p_community, ArrayList p_trapRows)
        {
            Int32 p_specificTrapID = -1;
            string location = string.Empty;
            string message = string.Empty;
            string portIndex = string.Empty;
            GlobalConsts.eTrapType severity = GlobalConsts.eTrapType.notification;
            
            // Rows 1 to 3 and the row before last are read below, so fewer than four rows cannot
            // be handled and are dropped.
            if (p_trapRows.Count < 4)
                return;

            try
            {
                // When a RecievedTrapMesage subscriber exists, the trap is sent only through that
                // event and the older RecievedTrap path below is skipped.
                if (null != RecievedTrapMesage)
                {
                    #region add v 11.0.74.9588

                    // 17.05.17
                    // a temporary solution - wait for webapi changes
                    int i = p_trapRows.Count - 2; //by default "originating ip" is last parametr
                    // The originating address is read from the row before last by default; with
                    // four rows i is 2.
                    if (((string)p_trapRows[i]).IndexOf("1.3.6.1.3.1057.1") != -1)
                    {
                        // this is 10G (O18) trap
                        var trap_fragment = (string)p_trapRows[i - 2];
                        // When the extra address parameter is present the originating IP sits two
                        // rows earlier, so i moves back by 2; i - 1 must still be a valid row or
                        // the lookup below throws and the catch logs it.
                        if (trap_fragment.IndexOf("1.3.6.1.6.3.18.1.3.0") != -1)
                        {
                            // the way of forwarding of PCB-trap by snmp 10G service has been changed
                            // newer version of 10G service transmit additional parametr in oid 1.3.6.1.6.3.18.1.3.0:
                            // the ip addr of O18-ODU, which reports that PCB is incorrect
                            // older versions of 10G service transmit other parametr ("originating ip") in last parametr
                            // need to skip one parametr in such case
                            i -= 2;
                        }
                    }
                    string addrString = string.Empty;
                    string addrStringV6 = string.Empty;                    
                    addrString = ReverseSenderIp(getValueFromTrapRow(p_trapRows[i]));

                    //exclude trap parameter with bad ip adress
                    if (addrString.Equals("0.0.0.0"))
                        addrString = string.Empty;

                    IPAddress ipv6addr;
                    // The IPv6 address is taken only if the row before it carries the IPv6 address
                    // OID, parses, and is not the unspecified address "::".
                    if (((string)p_trapRows[i - 1]).IndexOf("1.3.6.1.2.1.55.1.8.1.1.1") != -1 &&
                        IPAddress.TryParse(getValueFromTrapRow(p_trapRows[i - 1]), out ipv6addr) &&
                        !ipv6addr.ToString().Equals("::"))
                    {
                        addrStringV6 = ipv6addr.ToString();
                    }
                    var e = new ResponseTrapEventArgs()
                    {
                        OrignAddress= addrString,
                        OrignAddressV6 = addrStringV6
                    };
                    #endregion
                    // determine that trap comes from BDU(indoor)
                    // end just pass the trap message to handler               
                    if (((string)p_trapRows[2]).IndexOf(m_prefix) == -1)
                    {
                        // A row 2 that lacks the main prefix but has the BDU prefix is an
                        // indoor-unit trap; any other trap is skipped.
                        if (((string)p_trapRows[2]).IndexOf(m_prefix.Replace("1000", BDU_PREFIX)) != -1)
                        {                            
                            //09.12.16
                            //changes due to CAB evaluation v.1
                            portIndex = getValueFromTrapRow(p_trapRows[1]);
                            // The port index is the last dotted part of the row 1 value. Example:
                            // "x.y.5" gives "5".
                            portIndex = portIndex.Substring(portIndex.LastIndexOf('.') + 1, portIndex.Length - portIndex.LastIndexOf('.') - 1);
                            e.Location = GlobalResource.CTrapCatcherMsg_BDU;
                            e.Message = getValueFromTrapRow(p_trapRows[2]);                                              
                            // Convert.ToInt32 throws on a non-numeric index, which the outer catch
                            // logs, and the trap is dropped.
                            p_specificTrapID = Convert.ToInt32(portIndex);
                            e.PortIndex = p_specificTrapID.ToString();
                            //try to get message for BII trap
                            if (p_specificTrapID > 0)
                            {
                                e.Message = GetTrapMessageBySpecificID(p_specificTrapID, e.Message, out severity);
                                e.Severity = severity.ToString();
                            }                            
                        }
                        else
                        {
                            return; //skip trap for other devices
                        }
                    }
                    else
                    {
                        portIndex = getValueFromTrapRow(p_trapRows[1]);
                        portIndex = portIndex.Substring(portIndex.LastIndexOf('.') + 1, portIndex.Length - portIndex.LastIndexOf('.') - 1);
                        e.Message = getValueFromTrapRow(p_trapRows[2]);
                        e.Severity = getValueFromTrapRow(p_trapRows[3]);
                        e.PortIndex = portIndex;
                    }

                    if (null != RecievedTrapMesage)
                        RecievedTrapMesage(this, e);
                    return;
                }

                // This older path is used only when nobody subscribes to RecievedTrapMesage.
                if (((string)p_trapRows[2]).IndexOf(m_prefix) == -1)
                {
                    if (((string)p_trapRows[2]).IndexOf(m_prefix.Replace("1000", BDU_PREFIX)) != -1)
                    {
                        //09.12.16
                        //changes due to CAB evaluation v.1
                        location = GlobalResource.CTrapCatcherMsg_BDU;
                        message = getValueFromTrapRow(p_trapRows[2]);
                        portIndex = getValueFromTrapRow(p_trapRows[1]);
                        portIndex = portIndex.Substring(portIndex.LastIndexOf('.') + 1, portIndex.Length - portIndex.LastIndexOf('.') - 1);
                        // For indoor traps the last part of row 1 is used as the specific trap ID
                        // that selects the message text.
                        p_specificTrapID = Convert.ToInt32(portIndex);
                        if (p_specificTrapID > 0)
                        {
                            message = GetTrapMessageBySpecificID(p_specificTrapID, message, out severity);                            
                        } 
                    }
                    else
                    {
                        return; //skip trap for other devices
                    }
                }
                else
                {
                    // Here the sender address comes from the trap content, not the agentAddress
                    // argument, so it overwrites the argument.
                    agentAddress =  ReverseSenderIp(getValueFromTrapRow(p_trapRows[p_trapRows.Count-2]));
                    location = Location(agentAddress, p_community);
                    message = getValueFromTrapRow(p_trapRows[2]);
                    message = message.Replace("(Local)", "").Replace("(Remote)", "");
                    int num;
                    // A severity that is not a number falls back to info instead of failing the
                    // trap.
                    if (int.TryParse(getValueFromTrapRow(p_trapRows[3]), out num))
                    {
                        severity = (GlobalConsts.eTrapType)num;
                    } else
                    {
                        severity = GlobalConsts.eTrapType.info;
                    }
                }
                Trace.WriteLine("Trap : " + message);
                // Traps that produce an empty message, such as unknown IDs, are never raised.
                if (RecievedTrap != null && !message.Equals(string.Empty))
                {
                    RecievedTrap(message, severity, location, agentAddress);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Arrange the received trap into a string.
        /// </summary>
        /// <param name="p_message">The recieved trap.</param>
        protected void TrapTreatment(TrapMessage p_message)
        {
            string location = string.Empty;
            string message = string.Empty;
            GlobalConsts.eTrapType severity = GlobalConsts.eTrapType.notification;

            // An empty variable list is dropped; Variables[0] is read below without further
            // checks.
            if (p_message.Variables.Count <= 0)
                return;

            try
            {
                if (null != RecievedTrapMesage)
                {
                    var e = new ResponseTrapEventArgs()
                    {
                        OrignAddress = p_message.AgentAddress,
                        CommunityString = p_message.Community
                    };
                    // A trap belongs to the main equipment if either the enterprise OID or the
                    // first variable's OID contains the prefix.
                    if (!p_message.Enterprise.Contains(m_prefix) && !p_message.Variables[0].Id.Contains(m_prefix))
                    {
                        if (p_message.Enterprise.Contains(m_prefix.Replace("1000", BDU_PREFIX)) || p_message.Variables[0].Id.Contains(m_prefix.Replace("1000", BDU_PREFIX)))
                        {
                             //09.12.16
                            //changes due to CAB evaluation v.1
                            message = p_message.Variables[0].Value.ToString().Replace("(Local)", "").Replace("(Remote)", ""); ;
                            e.Location = GlobalResource.CTrapCatcherMsg_BDU;
                            e.Message = GetTrapMessageBySpecificID(p_message.SpecificTrap, message, out severity);
                            e.Severity = severity.ToString();
                        }
                        else
                        {
                            return; //skip trap with other community var
                        }
                    }
                    else
                    {
                        e.Message = p_message.Variables[0].Value.ToString();
                        // Main-equipment traps are expected to carry at least two variables,
                        // message then severity; a shorter trap throws here and is logged.
                        e.Severity = p_message.Variables[1].Value.ToString();
                        e.PortIndex = p_message.SpecificTrap.ToString();
                    }
                    
                    if (null != RecievedTrapMesage)
                        RecievedTrapMesage(this, e);
                    return;
                }
                
                if (!p_message.Enterprise.Contains(m_prefix) && !p_message.Variables[0].Id.Contains(m_prefix))
                {
                    if (p_message.Enterprise.Contains(m_prefix.Replace("1000", BDU_PREFIX)) || p_message.Variables[0].Id.Contains(m_prefix.Replace("1000", BDU_PREFIX)))
                    {
                        //09.12.16
                        //changes due to CAB evaluation v.1
                        location = "BDU";
                        message = p_message.Variables[0].Value.ToString().Replace("(Local)", "").Replace("(Remote)", ""); ;
                        message = GetTrapMessageBySpecificID(p_message.SpecificTrap, message, out severity);                        
                    }
                    else
                    {
                        return; //skip trap with other community var
                    }
                }
                else
                {
                    location = Location(p_message.AgentAddress, p_message.Community);
                    message = p_message.Variables[0].Value.ToString().Replace("(Local)", "").Replace("(Remote)", "");
                    // A non-numeric severity throws here and the trap is logged and dropped,
                    // unlike the row-based overload, which falls back to info.
                    severity = (GlobalConsts.eTrapType)Convert.ToInt32(p_message.Variables[1].Value.ToString());
                }
                Trace.WriteLine("Trap : " + message);
                if (RecievedTrap != null && !message.Equals(string.Empty))
                {
                    RecievedTrap(message, severity, location, p_message.AgentAddress.ToString());
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// A v2c notification carries the v1 trap as variables (RFC 3584): sysUpTime.0, snmpTrapOID.0
        /// (the enterprise, 0 and the specific trap), the trap's variables, then snmpTrapEnterprise.0.
        /// It is treated as the v1 trap it stands for.
        /// </summary>
        protected void NotificationTreatment(NotificationMessage message)
        {
            if (message.Variables.Count < 3)
                return;

            string trapOid = message.Variables[1].Value.ToString();
            int specific = trapOid.LastIndexOf('.');
            string enterprise = trapOid.Substring(0, specific);
            var trap = new TrapMessage
            {
                Enterprise = enterprise.EndsWith(".0") ? enterprise.Substring(0, enterprise.Length - 2) : enterprise,
                SpecificTrap = Convert.ToInt32(trapOid.Substring(specific + 1)),
                AgentAddress = message.Origin == null ? string.Empty : message.Origin.Address.ToString(),
                Community = message.Community
            };
            for (int i = 2; i < message.Variables.Count; i++)
            {
                if (!message.Variables[i].Id.StartsWith("1.3.6.1.6.3.1.1.4.3"))
                    trap.Variables.Add(message.Variables[i]);
            }
            TrapTreatment(trap);
        }

        #region BDU(02.12.2016)

        private bool IsBduTrap(TrapMessage p_message)
        {            
            return p_message.Enterprise.Contains(m_prefix.Replace("1000", BDU_PREFIX)) ||
                p_message.Variables[0].Id.Contains(m_prefix.Replace("1000", BDU_PREFIX));
        }
        #endregion

        /// <summary>
        /// Get a trap message according to the trap ID.
        /// </summary>
        /// <param name="p_specificTrapID">The trap's ID.</param>
        /// <param name="p_specificParameter">The trap's incoming parameter.</param>
        /// <param name="p_severity">The trap's severity.</param>
        /// <returns>The trap's message.</returns>
        protected string GetTrapMessageBySpecificID(int p_specificTrapID, string p_specificParameter, out GlobalConsts.eTrapType p_severity)
        {
            // Severity stays info for unknown IDs; those IDs also get an empty message text.
            p_severity = GlobalConsts.eTrapType.info;

            try
            {
                string message = string.Empty;
                switch (p_specificTrapID)
                {
                    ////Change radio channel.
                    case 10:
                        message = GlobalResource.genMsg_trap10;
                        p_severity = GlobalConsts.eTrapType.major;
                        break;
                    ////Change link to use up to date MODEM table.
                    case 11:
                        message = GlobalResource.genMsg_trap11;
                        p_severity = GlobalConsts.eTrapType.notification;
                        break;
                    ////Change radio tx power.
                    case 12:
                        message = GlobalResource.genMsg_trap12;
                        p_severity = GlobalConsts.eTrapType.major;
                        break;
                        ////Link disconnected.
                    case 30:
                        message = GlobalResource.genMsg_trap30;
                        p_severity = GlobalConsts.eTrapType.major;
                        break;
                        ////Link operational .
                    case 31:
                        message = GlobalResource.genMsg_trap31;
                        p_severity = GlobalConsts.eTrapType.notification;
                        break;
                        ////Link ADAPTIVE - DEGRADE down. 
                    case 32:
                        message = GlobalResource.genMsg_trap32;
                        p_severity = GlobalConsts.eTrapType.major;
                        break;
                        ////Link operational. 
                    case 50:
                        message = GlobalResource.genMsg_trap50;
                        p_severity = GlobalConsts.eTrapType.notification;
                        break;
                        ////Link safety.
                    case 51:
                        message = GlobalResource.genMsg_trap51;
                        p_severity = GlobalConsts.eTrapType.warning;
                        break;
                        //missing radio 
                    case 100:
                        message = GlobalResource.genMsg_trap100;
                        p_severity = GlobalConsts.eTrapType.info;
                        break;
                    default:
                        message = "";
                        break;
                }

                // The string "-1" marks a missing parameter; any other value is added after the
                // port label.
                if (!p_specificParameter.Equals("-1"))
                {
                    message += " " + GlobalResource.frmHostIPTxt_lblPort + " " + p_specificParameter;
                }
                return message;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return string.Empty;
            }
        }

        /// <summary>
        /// Get the trap's incoming parameter.
        /// </summary>
        /// <param name="p_trapRow">The trap's row.</param>
        /// <returns>The trap's incoming parameter.</returns>
        protected string getValueFromTrapRow(object p_trapRow)
        {
            try
            {
                string valueFromTrapRow = string.Empty;
                if (p_trapRow == null)
                    return valueFromTrapRow;

                valueFromTrapRow = Convert.ToString(p_trapRow);
                // The value is whatever follows the first colon, trimmed; a row without a colon is
                // returned whole, because IndexOf gives -1 and Substring then starts at 0.
                valueFromTrapRow = valueFromTrapRow.Substring(valueFromTrapRow.IndexOf(":") + 1).Trim();
                return valueFromTrapRow;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return string.Empty;
            }
        }

        #endregion
   }

    #endregion
}
