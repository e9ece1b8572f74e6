// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): SNMP messages (requests, response, traps), variable
// bindings, versions and error codes, as 012 and 020 build and read them.
using System;
using System.Collections.Generic;
using Dart.Snmp.SimpleType;

namespace Dart.Snmp
{
    /// <summary>SNMP version; the callers use both spellings (One/Ver1, Three/Ver3).</summary>
    public enum SnmpVersion
    {
        One = 0,
        Two = 1,
        Three = 3,
        Ver1 = One,
        Ver3 = Three
    }

    /// <summary>SNMP error-status codes (RFC 3416).</summary>
    public enum ErrorStatus
    {
        NoError = 0,
        TooBig = 1,
        NoSuchName = 2,
        BadValue = 3,
        ReadOnly = 4,
        GenErr = 5,
        NoAccess = 6,
        WrongType = 7,
        WrongLength = 8,
        WrongEncoding = 9,
        WrongValue = 10,
        NoCreation = 11,
        InconsistentValue = 12,
        ResourceUnavailable = 13,
        CommitFailed = 14,
        UndoFailed = 15,
        AuthorizationError = 16,
        NotWritable = 17,
        InconsistentName = 18
    }

    /// <summary>One variable binding: an object identifier and its value (null reads as NULL).</summary>
    public class Variable
    {
        public Variable(string id) : this(id, null) { }

        public Variable(string id, SnmpValue value)
        {
            Id = id == null ? null : id.Trim().TrimStart('.');
            Value = value;
        }

        public string Id { get; set; }

        public SnmpValue Value { get; set; }

        public override string ToString() { return Id + " = " + Value; }
    }

    public class VariableCollection : List<Variable>
    {
    }

    /// <summary>Base of every SNMP message.</summary>
    public abstract class MessageBase
    {
        protected MessageBase()
        {
            Version = SnmpVersion.One;
            Community = "public";
            Security = new Security();
            Variables = new VariableCollection();
        }

        public SnmpVersion Version { get; set; }

        /// <summary>Community string (v1, v2c).</summary>
        public string Community { get; set; }

        /// <summary>User-based security parameters (v3).</summary>
        public Security Security { get; set; }

        /// <summary>Request id of the PDU.</summary>
        public int Id { get; set; }

        /// <summary>Caller's own data; not sent.</summary>
        public object Tag { get; set; }

        public VariableCollection Variables { get; private set; }

        /// <summary>Where a received message came from.</summary>
        public System.Net.IPEndPoint Origin { get; internal set; }

        /// <summary>The v3 msgID (for requests it is the request id).</summary>
        internal int MessageId { get; set; }

        internal abstract byte PduTag { get; }
    }

    /// <summary>Base of the requests a manager sends.</summary>
    public abstract class RequestMessage : MessageBase
    {
    }

    public class GetMessage : RequestMessage
    {
        internal override byte PduTag { get { return Ber.GetPdu; } }
    }

    public class GetNextMessage : RequestMessage
    {
        internal override byte PduTag { get { return Ber.GetNextPdu; } }
    }

    public class SetMessage : RequestMessage
    {
        internal override byte PduTag { get { return Ber.SetPdu; } }
    }

    /// <summary>The agent's answer to a request.</summary>
    public class ResponseMessage : MessageBase
    {
        public ResponseMessage()
        {
        }

        /// <summary>An empty response to <paramref name="request"/>: same id, version, community and security.</summary>
        public ResponseMessage(RequestMessage request)
        {
            Id = request.Id;
            MessageId = request.MessageId;
            Version = request.Version;
            Community = request.Community;
            Security = request.Security;
        }

        public ErrorStatus ErrorStatus { get; set; }

        /// <summary>1-based index of the variable that caused the error (0 for none).</summary>
        public int ErrorIndex { get; set; }

        internal override byte PduTag { get { return Ber.ResponsePdu; } }
    }

    /// <summary>SNMPv1 trap.</summary>
    public class TrapMessage : MessageBase
    {
        public TrapMessage() : this(6, 0, "0.0") { }

        public TrapMessage(int genericTrap, int specificTrap, string enterprise)
        {
            GenericTrap = genericTrap;
            SpecificTrap = specificTrap;
            Enterprise = enterprise;
            AgentAddress = "0.0.0.0";
        }

        /// <summary>Object identifier of the sending enterprise.</summary>
        public string Enterprise { get; set; }

        /// <summary>IPv4 address of the agent, dotted.</summary>
        public string AgentAddress { get; set; }

        /// <summary>0 coldStart ... 6 enterpriseSpecific.</summary>
        public int GenericTrap { get; set; }

        public int SpecificTrap { get; set; }

        /// <summary>sysUpTime of the agent when sending, in hundredths of a second.</summary>
        public uint TimeStamp { get; set; }

        internal override byte PduTag { get { return Ber.TrapV1Pdu; } }
    }

    /// <summary>SNMPv2 notification (trap, or inform when IsInform).</summary>
    public class NotificationMessage : MessageBase
    {
        public NotificationMessage()
        {
            Version = SnmpVersion.Two;
        }

        public bool IsInform { get; set; }

        internal override byte PduTag { get { return IsInform ? Ber.InformPdu : Ber.TrapV2Pdu; } }
    }

    /// <summary>SNMPv3 report (discovery, security errors).</summary>
    internal class ReportMessage : MessageBase
    {
        internal override byte PduTag { get { return Ber.ReportPdu; } }
    }
}
