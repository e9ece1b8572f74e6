using System;
using System.Collections;
using System.Net;
using System.Runtime.InteropServices;
using System.Diagnostics;


namespace WmuxSnmpMng
{
    /// <summary>
    /// Wraps one WinSNMP session that receives traps and raises ReceivedTrap with each trap's
    /// source entity, context and variable bindings as text. StopServer releases what StartServer
    /// set up.
    /// </summary>
    class SnmpApiHelper
    {
        private const int MAX_BYTES_ARR_LENGTH_IN_BYTES = 1024;
        private IntPtr hSnmp = IntPtr.Zero;
        /// <summary>
        /// Scratch buffer shared by every text conversion, so each result is read out before the
        /// next conversion overwrites it. The 1408 passed to the API calls must stay equal to the
        /// size allocated in StartServer.
        /// </summary>
        private IntPtr OTSBuffer;
        /// <summary>
        /// Kept in a field so the garbage collector cannot collect the delegate while the native
        /// library still holds its function pointer.
        /// </summary>
        private SnmpApi.SnmpCallback SnmpCB;
        /// <summary>
        /// Reused for octet values; it grows to the longest value seen and never shrinks.
        /// </summary>
        private byte[] m_bytesArr;
        /// <summary>
        /// VblToArrayList clears and returns this same instance on every call, so a trap's list is
        /// refilled by the next trap.
        /// </summary>
        private ArrayList m_VariablesArray;
        public event Action<string, string, System.Collections.ArrayList> ReceivedTrap;
        private IPAddress m_TrapSourceIPAddress;

        public SnmpApiHelper()
        {
            m_bytesArr = new byte[MAX_BYTES_ARR_LENGTH_IN_BYTES];
            m_VariablesArray = new ArrayList();
        }

        /// <summary>
        /// The steps run in order: unregister, close the session, global cleanup, and only then
        /// free the buffer that the session's callback writes into. If any step throws, the error
        /// is logged and isStarted keeps its value.
        /// </summary>
        internal void StopServer(ref bool isStarted)
        {
            try
            {
                // Passing 0 (the SNMPAPI_OFF value) as the last SnmpRegister argument cancels the
                // trap registration that StartServer made with SNMPAPI_ON.
                SNMPAPI_STATUS status;
                // stop tarp server
                status = SnmpApi.SnmpRegister(hSnmp, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, IntPtr.Zero, 0);
                if (status != SNMPAPI_STATUS.SNMPAPI_SUCCESS)
                {
                    throw new Exception("SNMP Initialization Error");
                }
                // unregister session    
                SnmpApi.SnmpClose(hSnmp);
                // shutdown
                SnmpApi.SnmpCleanup();

                //cleanup in when shutdown
                Marshal.FreeHGlobal(OTSBuffer);

                isStarted = false;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// A function that starts the TRAP server
        /// </summary>
        /// <param name="trapPort">not used</param>
        /// <returns>success or failure</returns>
        public bool StartServer(int trapPort, ref bool isStarted)
        {
            try
            {
                int maxMsgSize;
                int OIDLen;
                int ContextLen;
                int maxBindings;
                int k;

                //buffer that receives the strings converted by the SNMP API
                OTSBuffer = Marshal.AllocHGlobal(1408);

                // The same delegate instance goes to SnmpCreateSession and stays referenced by
                // SnmpCB.
                SnmpCB = new SnmpApi.SnmpCallback(OnSnmpMessage);

                /* 1.Initialize */
                SNMPAPI_STATUS status = SnmpApi.SnmpStartup(
                            out maxMsgSize,
                            out OIDLen,
                            out ContextLen,
                            out maxBindings,
                            out k);
                if (status != SNMPAPI_STATUS.SNMPAPI_SUCCESS)
                {
                    throw new Exception("SNMP Initialization Error");
                }

                /* 2.Open a session */
                hSnmp = SnmpApi.SnmpCreateSession(
                    IntPtr.Zero,     /*always 0, Win32 only*/
                    0,               /*always 0, Win32 only*/
                    SnmpCB,          /*once we have this we can work with the traps 'event' driven*/
                    IntPtr.Zero);    /*user supplied identifier for this session*/

                /* 3.Registration */
                status = SnmpApi.SnmpRegister(
                        hSnmp,              /*hSNMPSession*/
                        IntPtr.Zero,	/*hWndMessageReceiver, Win32 only*/
                        IntPtr.Zero,	/*sMessageRec, Win32 only*/
                        IntPtr.Zero,	/*pAgent, NULL for default to any agent*/
                        IntPtr.Zero,    /*nSessTimeoutOverride, NULL for default*/
                        (int)SNMPAPI_RETRANSMIT.SNMPAPI_ON);
                if (status != SNMPAPI_STATUS.SNMPAPI_SUCCESS)
                {
                    throw new Exception("SNMP Initialization Error");
                }


                /* Enable (or Disable) retransmission */
                SnmpApi.SnmpSetRetransmitMode(SNMPAPI_RETRANSMIT.SNMPAPI_ON);

                /* set the message trnaslate mode */
                SnmpApi.SnmpSetTranslateMode(SNMPAPI_TRANSLATE.SNMPAPI_UNTRANSLATED_V2);

                // Set only after startup, session and registration all succeed. Any failure is
                // logged and returns false with isStarted untouched.
                isStarted = true;
                return true;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// This function is in charge of extracting the messages that where sent
        /// to the computer trap listener.
        /// </summary>
        /// <param name="session">the session that the messages were retrieved from</param>
        /// <param name="hwnd">More like a combination of event and message mechanism 
        /// but we do not use it as we are working with 'events'</param>
        /// <param name="msg">More like a combination of event and message mechanism 
        /// but we do not use it as we are working with 'events'</param>
        /// <param name="wparam">More like a combination of event and message mechanism 
        /// but we do not use it as we are working with 'events'</param>
        /// <param name="lparam">More like a combination of event and message mechanism 
        /// but we do not use it as we are working with 'events'</param>
        /// <param name="data">More like a combination of event and message mechanism 
        /// but we do not use it as we are working with 'events'</param>
        private SNMPAPI_STATUS OnSnmpMessage(
                IntPtr session, IntPtr hwnd, int msg,
                uint wparam, uint lparam, IntPtr data)
        {
            int nPduType;
            int nErrStatus;
            int nErrIndex;
            int nBindings;
            IntPtr h_svb;
            IntPtr srcAgentEntity;
            IntPtr dstAgentEntity;
            IntPtr hEnterpriseId;
            IntPtr context;
            string sTrappedMessage = string.Empty;
            string sOid = string.Empty;
            string sContext = string.Empty;
            SMIOCTETS Context = new SMIOCTETS();

            // Each native handle is freed as soon as its text has been taken.
            try
            {
                //get the message from the network
                SNMPAPI_STATUS status = SnmpApi.SnmpRecvMsg(
                        session,
                        out srcAgentEntity,
                        out dstAgentEntity,
                        out context,
                        out hEnterpriseId);

                if (status != SNMPAPI_STATUS.SNMPAPI_SUCCESS)
                {
                    throw new Exception("SnmpRecvMsg Error");
                }
  
                // Any status other than FAILURE counts as success here.
                status = SnmpApi.SnmpContextToStr(context, ref Context);
                if (status != SNMPAPI_STATUS.SNMPAPI_FAILURE)
                {
                    // The explicit size is used because the context octets need not end in a zero
                    // byte.
                    sContext = Marshal.PtrToStringAnsi(Context.octets, (int)Context.size);
                }

                SnmpApi.SnmpFreeDescriptor(
                    (int)SNMPAPI_SYNTAX.SNMP_SYNTAX_OCTETS,
                    ref Context);

                SnmpApi.SnmpFreeContext(context);

                // The source entity text becomes sTrappedMessage, the first ReceivedTrap argument.
                // It is read at once because the next call reuses OTSBuffer.
                status = SnmpApi.SnmpEntityToStr(srcAgentEntity, 1408, OTSBuffer);

                if (status != SNMPAPI_STATUS.SNMPAPI_FAILURE)
                {
                    sTrappedMessage = Marshal.PtrToStringAnsi(OTSBuffer);
                }

                status = SnmpApi.SnmpEntityToStr(dstAgentEntity, 1408, OTSBuffer);

                if (status != SNMPAPI_STATUS.SNMPAPI_FAILURE)
                {
                    sOid = Marshal.PtrToStringAnsi(OTSBuffer);
                }

                SnmpApi.SnmpFreeEntity(srcAgentEntity);
                SnmpApi.SnmpFreeEntity(dstAgentEntity);

                // Get pdu information returns the h_svb
                status = SnmpApi.SnmpGetPduData(
                        hEnterpriseId,
                        out nPduType,
                        out nErrStatus,
                        out nErrIndex,
                        out nBindings,
                        out h_svb);
                // Freed before the status check, so the PDU is released on both the success and
                // the failure path.
                SnmpApi.SnmpFreePdu(hEnterpriseId);

                if (status != SNMPAPI_STATUS.SNMPAPI_SUCCESS)
                {
                    throw new Exception("SnmpGetPduData Error");
                }

                ArrayList trapVarsArray;

                // Only SNMPv2 trap PDUs (167) are passed on. SNMP_PDU_V1TRAP (164), INFORM and the
                // other PDU types raise no event.
                if (nPduType == (int)SNMPAPI_PDU.SNMP_PDU_TRAP)
                {
                    trapVarsArray = VblToArrayList(h_svb);

                    SnmpApi.SnmpFreeVbl(h_svb);

                    if (ReceivedTrap != null)
                        ReceivedTrap(sTrappedMessage, sContext, trapVarsArray);
                }
                else
                {
                    SnmpApi.SnmpFreeVbl(h_svb);
                }
            }
            catch (Exception ex)
            {
                Trace.WriteLine(ex.Message);
            }

            // Success is returned even after an error, which was only traced above.
            return SNMPAPI_STATUS.SNMPAPI_SUCCESS;
        }

        /// <summary>
        /// Returns one "oid: value" string per binding, e.g. "1.3.6.1.2.1.1.3.0: 00:01:02.030". It
        /// stops at the first binding that cannot be read and skips bindings whose OID does not
        /// convert.
        /// </summary>
        private ArrayList VblToArrayList(IntPtr vbl)
        {
            int count = 0;
            SMIOID oid = new SMIOID();
            SMIVALUE sval = new SMIVALUE();
            m_VariablesArray.Clear();

            // SnmpCountVbl returns the count in the status value. FAILURE is 0, so a failed call
            // leaves count at 0 and the loop does not run.
            SNMPAPI_STATUS status = SnmpApi.SnmpCountVbl(vbl);
            if (status != SNMPAPI_STATUS.SNMPAPI_FAILURE)
            {
                count = (int)status;
            }

            m_VariablesArray.Capacity = count;

            // WinSNMP binding indexes start at 1.
            for (int i = 1; i <= count; i++)
            {
                status = SnmpApi.SnmpGetVb(vbl, i, ref oid, ref sval);

                if (status != SNMPAPI_STATUS.SNMPAPI_SUCCESS)
                    break;

                string oidString = OidToString(ref oid);
                string valueString = VbToString(ref sval);

                if (oidString != null)
                    m_VariablesArray.Add(oidString + ": " + valueString);
            }
            return m_VariablesArray;
        }

        /// <summary>
        /// Returns null when conversion fails. The OID descriptor is freed in both cases, unless an
        /// exception is thrown first.
        /// </summary>
        private string OidToString(ref SMIOID oid)
        {
            string str = null;
            try
            {
                SNMPAPI_STATUS status = SnmpApi.SnmpOidToStr(ref oid, 1408, OTSBuffer);
                if (status != SNMPAPI_STATUS.SNMPAPI_FAILURE)
                {
                    str = Marshal.PtrToStringAnsi(OTSBuffer);
                }

                SnmpApi.SnmpFreeDescriptor(
                    (int)SNMPAPI_SYNTAX.SNMP_SYNTAX_OID,
                    ref oid);
            }
            catch (Exception ex)
            {
                Console.WriteLine(String.Format("OidToString Exception: {0}{1}{0}{2}",
                            Environment.NewLine, ex.Message, ex.StackTrace));
            }

            return str;
        }

        /// <summary>
        /// Returns "" for syntaxes not listed below and "(null)" when a conversion throws.
        /// </summary>
        private string VbToString(ref SMIVALUE sval)
        {
            try
            {
                string str = "";

                switch (sval.type)
                {
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_INT:
                        str = sval.val.sNumber.ToString();
                        break;
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_CNTR32:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_GAUGE32:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_UINT32:
                        str = sval.val.uNumber.ToString();
                        break;
                    // TIMETICKS counts hundredths of a second, 10 ms each in TimeSpan ticks.
                    // Example: 6203 gives "00:01:02.0300000".
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_TIMETICKS:
                        str = new TimeSpan(sval.val.uNumber * TimeSpan.TicksPerMillisecond * 10).ToString();
                        // The last '.' is a fraction only when it follows the last ':'. Cutting
                        // four of its seven digits turns 00:01:02.0300000 into 00:01:02.030. A day
                        // separator, as in 1.00:00:00, is left alone, and whole seconds have no
                        // fraction to cut.
                        if (str.LastIndexOf('.') > str.LastIndexOf(':'))
                            str = str.Substring(0, str.Length - 4);
                        break;
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_CNTR64:
                        str = sval.val.hNumber.ToString();
                        break;
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_BITS:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_OCTETS:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_OPAQUE:
                        if (sval.val.str.size > 0)
                        {
                            int i = 0;
                            int len = (int)sval.val.str.size;

                            if (len > m_bytesArr.Length)
                            {
                                m_bytesArr = new byte[len];
                            }

                            // trivial case first 
                            Array.Clear(m_bytesArr, 0, m_bytesArr.Length);
                            Marshal.Copy(sval.val.str.octets, m_bytesArr, 0, len);
                            // test for control bytes 
                            for (i = 0; i < len; i++)
                            {
                                // Any control character (bytes 0–31 and 127–159) turns the whole
                                // value into Base64, except a zero in the last byte, which is kept
                                // as a C string terminator. Example: bytes 41 42 00 stay text,
                                // while 41 00 42 become "QQBC".
                                if (Char.IsControl((char)m_bytesArr[i]) &&
                                    ((i < (len - 1)) || (m_bytesArr[i] != 0)))
                                {
                                    // must do Base64Encoding
                                    str = Convert.ToBase64String(m_bytesArr, 0, len);
                                    break;
                                }
                            }

                            // i reaches len only when the scan found no control byte.
                            if (i == len)
                            {
                                str = Marshal.PtrToStringAnsi(sval.val.str.octets,
                                        (int)sval.val.str.size);
                            }

                            SnmpApi.SnmpFreeDescriptor((int)sval.type, ref sval.val.str);
                        }
                        break;

                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_IPADDR:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_NSAPADDR:
                        // Only the four address bytes are read. They are given in reverse order,
                        // as the little-endian read always gave them: CTrapCatcher.ReverseSenderIp
                        // turns the originating address back. The result is also kept in
                        // m_TrapSourceIPAddress.
                        byte[] ipBytes = new byte[4];
                        Marshal.Copy(sval.val.str.octets, ipBytes, 0, 4);
                        Array.Reverse(ipBytes);
                        m_TrapSourceIPAddress = new IPAddress(ipBytes);
                        str = m_TrapSourceIPAddress.ToString();
                        SnmpApi.SnmpFreeDescriptor((int)sval.type, ref sval.val.str);
                        break;

                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_OID:
                        // OidToString also frees this OID descriptor.
                        str = OidToString(ref sval.val.oid);
                        break;

                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_NULL:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_NOSUCHOBJECT:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_NOSUCHINSTANCE:
                    case SNMPAPI_SYNTAX.SNMP_SYNTAX_ENDOFMIBVIEW:
                        str = "(null)";
                        break;
                }
                return str;
            }
            catch (Exception)
            {
                return "(null)";
            }
        }
    }
}
