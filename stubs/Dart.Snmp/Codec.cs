// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): turns messages into SNMP datagrams and back -
// community messages (v1, v2c) and user-based security messages (v3, RFC 3412/3414).
using System;
using System.Linq;
using System.Net;
using System.Security.Cryptography;
using Dart.Snmp.SimpleType;

namespace Dart.Snmp
{
    /// <summary>The authoritative engine that a v3 message is sent with.</summary>
    internal struct EngineState
    {
        public byte[] Id;
        public int Boots;
        public int Time;
    }

    /// <summary>A v3 message failed the user-based security checks; an agent answers it with a report.</summary>
    internal class UsmException : Exception
    {
        public UsmException(string statistic, string message) : base(message)
        {
            Statistic = statistic;
        }

        /// <summary>The usmStats object (Dart.Snmp.OID.Usm) that counts this failure.</summary>
        public string Statistic { get; private set; }

        public int MessageId { get; set; }
        public int RequestId { get; set; }
        public bool Reportable { get; set; }
        public Security Security { get; set; }
    }

    internal static class Codec
    {
        private const int MaxMessageSize = 65507;
        private const byte FlagAuth = 1, FlagPriv = 2, FlagReportable = 4;

        // ---- encoding ----

        private static byte[] VarBinds(MessageBase message)
        {
            return Ber.Tlv(Ber.Sequence, Ber.Concat(message.Variables.Select(v =>
                Ber.Constructed(Ber.Sequence, Ber.Tlv(Ber.ObjectId, Ber.OidContent(v.Id)), v.Value == null ? Ber.Tlv(Ber.Null, new byte[0]) : v.Value.Encode())).ToArray()));
        }

        public static byte[] Pdu(MessageBase message)
        {
            var trap = message as TrapMessage;
            if (trap != null)
            {
                return Ber.Constructed(Ber.TrapV1Pdu,
                    Ber.Tlv(Ber.ObjectId, Ber.OidContent(trap.Enterprise)),
                    Ber.Tlv(Ber.IpAddress, new IpAddress(string.IsNullOrEmpty(trap.AgentAddress) ? "0.0.0.0" : trap.AgentAddress).Value),
                    Ber.Int(trap.GenericTrap),
                    Ber.Int(trap.SpecificTrap),
                    Ber.Tlv(Ber.TimeTicks, Ber.UnsignedContent(trap.TimeStamp)),
                    VarBinds(trap));
            }
            var response = message as ResponseMessage;
            return Ber.Constructed(message.PduTag,
                Ber.Int(message.Id),
                Ber.Int(response == null ? 0 : (int)response.ErrorStatus),
                Ber.Int(response == null ? 0 : response.ErrorIndex),
                VarBinds(message));
        }

        /// <summary>A v1 trap sent as v2c or v3 becomes a v2 trap (RFC 3584 3.1).</summary>
        private static MessageBase AsNotification(TrapMessage trap)
        {
            var notification = new NotificationMessage { Version = trap.Version, Community = trap.Community, Security = trap.Security, Id = trap.Id };
            var trapOid = trap.GenericTrap == 6 ? trap.Enterprise + ".0." + trap.SpecificTrap : "1.3.6.1.6.3.1.1.5." + (trap.GenericTrap + 1);
            notification.Variables.Add(new Variable("1.3.6.1.2.1.1.3.0", new TimeTicks(trap.TimeStamp)));
            notification.Variables.Add(new Variable("1.3.6.1.6.3.1.1.4.1.0", new ObjectIdentifier(trapOid)));
            notification.Variables.AddRange(trap.Variables);
            notification.Variables.Add(new Variable("1.3.6.1.6.3.1.1.4.3.0", new ObjectIdentifier(trap.Enterprise)));
            return notification;
        }

        public static byte[] EncodeCommunity(MessageBase message)
        {
            if (message is TrapMessage && message.Version != SnmpVersion.One) message = AsNotification((TrapMessage)message);
            return Ber.Constructed(Ber.Sequence,
                Ber.Int((int)message.Version),
                Ber.Octets(System.Text.Encoding.UTF8.GetBytes(message.Community ?? string.Empty)),
                Pdu(message));
        }

        public static byte[] EncodeV3(MessageBase message, EngineState engine, bool reportable)
        {
            if (message is TrapMessage) message = AsNotification((TrapMessage)message);
            var security = message.Security ?? new Security();
            var scoped = Ber.Constructed(Ber.Sequence, Ber.Octets(engine.Id), Ber.Octets(security.ContextName ?? new byte[0]), Pdu(message));
            var flags = (byte)((security.Authenticates ? FlagAuth : 0) | (security.Encrypts ? FlagPriv : 0) | (reportable ? FlagReportable : 0));
            var privParams = new byte[0];
            var data = scoped;
            if (security.Encrypts)
            {
                data = Ber.Octets(Usm.Encrypt(security, engine.Id, engine.Boots, engine.Time, scoped, out privParams));
            }
            var engineTlv = Ber.Octets(engine.Id);
            var bootsTlv = Ber.Int(engine.Boots);
            var timeTlv = Ber.Int(engine.Time);
            var userTlv = Ber.Octets(System.Text.Encoding.UTF8.GetBytes(security.Username ?? string.Empty));
            var authTlv = Ber.Octets(new byte[security.Authenticates ? Usm.DigestLength : 0]);
            var inner = Ber.Concat(engineTlv, bootsTlv, timeTlv, userTlv, authTlv, Ber.Octets(privParams));
            var secParams = Ber.Tlv(Ber.Sequence, inner);
            // Where the digest goes inside the security parameters: after their header, the fields before
            // it, and the digest's own tag and length (two bytes).
            var authInSec = (secParams.Length - inner.Length) + engineTlv.Length + bootsTlv.Length + timeTlv.Length + userTlv.Length + 2;
            var messageId = message.MessageId != 0 ? message.MessageId : message.Id;
            var versionTlv = Ber.Int(3);
            var globalTlv = Ber.Constructed(Ber.Sequence, Ber.Int(messageId), Ber.Int(MaxMessageSize), Ber.Octets(new[] { flags }), Ber.Int(3));
            var secTlv = Ber.Octets(secParams);
            var content = Ber.Concat(versionTlv, globalTlv, secTlv, data);
            var whole = Ber.Tlv(Ber.Sequence, content);
            if (security.Authenticates)
            {
                var offset = (whole.Length - content.Length) + versionTlv.Length + globalTlv.Length + (secTlv.Length - secParams.Length) + authInSec;
                var key = Usm.LocalizedKey(security.AuthenticationPassword, security.AuthenticationProtocol, engine.Id);
                var digest = Usm.Digest(security.AuthenticationProtocol, key, whole);
                Buffer.BlockCopy(digest, 0, whole, offset, Usm.DigestLength);
            }
            return whole;
        }

        // ---- decoding ----

        /// <summary>
        /// Decodes a datagram. For v3, <paramref name="users"/> gives a user's passwords for an engine id
        /// (null: unknown user); <paramref name="localEngine"/>, when given, is the engine that requests
        /// must be addressed to (an agent's own). Throws FormatException for bad encodings and
        /// UsmException for security failures.
        /// </summary>
        public static MessageBase Decode(byte[] buffer, int length, Func<string, byte[], Passwords> users, Engine localEngine)
        {
            var outer = new BerReader(buffer, 0, length).ReadConstructed(Ber.Sequence);
            var version = outer.ReadInteger();
            if (version == 0 || version == 1)
            {
                var community = System.Text.Encoding.UTF8.GetString(outer.ReadOctets());
                var message = DecodePdu(outer);
                message.Version = (SnmpVersion)version;
                message.Community = community;
                return message;
            }
            if (version != 3) throw new FormatException("Unsupported SNMP version " + version + ".");

            var global = outer.ReadConstructed(Ber.Sequence);
            var messageId = (int)global.ReadInteger();
            global.ReadInteger();
            var flagBytes = global.ReadOctets();
            var securityModel = global.ReadInteger();
            if (flagBytes.Length != 1 || securityModel != 3) throw new FormatException("Unsupported v3 flags or security model.");
            var flags = flagBytes[0];

            int secStart;
            var secBytes = outer.ReadOctets(out secStart);
            var sec = new BerReader(buffer, secStart, secStart + secBytes.Length).ReadConstructed(Ber.Sequence);
            var engineId = sec.ReadOctets();
            var boots = (int)sec.ReadInteger();
            var time = (int)sec.ReadInteger();
            var user = System.Text.Encoding.UTF8.GetString(sec.ReadOctets());
            int authStart;
            var authParams = sec.ReadOctets(out authStart);
            var privParams = sec.ReadOctets();

            var security = new Security { Username = user, EngineId = engineId, EngineBoots = boots, EngineTime = time };
            Func<string, string, UsmException> fail = (statistic, text) =>
                new UsmException(statistic, text) { MessageId = messageId, Reportable = (flags & FlagReportable) != 0, Security = security };

            if ((flags & FlagPriv) != 0 && (flags & FlagAuth) == 0) throw new FormatException("Privacy without authentication.");
            if (localEngine != null && !engineId.SequenceEqual(localEngine.Id))
            {
                throw fail(OID.Usm.UnknownEngineIds, "Unknown engine id.");
            }
            if ((flags & FlagAuth) != 0)
            {
                var passwords = users == null ? null : users(user, engineId);
                if (passwords == null) throw fail(OID.Usm.UnknownUserNames, "Unknown user '" + user + "'.");
                security.AuthenticationPassword = passwords.AuthenticationPassword;
                security.AuthenticationProtocol = passwords.AuthenticationProtocol;
                security.PrivacyPassword = passwords.PrivacyPassword;
                security.PrivacyProtocol = passwords.PrivacyProtocol;
                if (!security.Authenticates) throw fail(OID.Usm.UnsupportedSecLevels, "User '" + user + "' has no authentication.");
                if ((flags & FlagPriv) != 0 && !security.Encrypts) throw fail(OID.Usm.UnsupportedSecLevels, "User '" + user + "' has no privacy.");
                if (authParams.Length != Usm.DigestLength) throw fail(OID.Usm.WrongDigests, "Bad digest length.");
                var copy = new byte[length];
                Buffer.BlockCopy(buffer, 0, copy, 0, length);
                for (var i = 0; i < Usm.DigestLength; i++) copy[authStart + i] = 0;
                var key = Usm.LocalizedKey(security.AuthenticationPassword, security.AuthenticationProtocol, engineId);
                if (!Usm.Digest(security.AuthenticationProtocol, key, copy).SequenceEqual(authParams)) throw fail(OID.Usm.WrongDigests, "Wrong digest.");
                if (localEngine != null && (boots != localEngine.Boots || Math.Abs(time - localEngine.Time) > 150))
                {
                    throw fail(OID.Usm.NotInTimeWindows, "Not in time window.");
                }
                if ((flags & FlagPriv) == 0)
                {
                    security.PrivacyPassword = null;
                    security.PrivacyProtocol = PrivacyProtocol.None;
                }
            }
            else if (localEngine != null && users != null && users(user, engineId) != null)
            {
                throw fail(OID.Usm.UnsupportedSecLevels, "User '" + user + "' must authenticate.");
            }

            BerReader scoped;
            if ((flags & FlagPriv) != 0)
            {
                byte[] plain;
                try
                {
                    plain = Usm.Decrypt(security, engineId, boots, time, outer.ReadOctets(), privParams);
                    scoped = new BerReader(plain, 0, plain.Length).ReadConstructed(Ber.Sequence);
                }
                catch (Exception e) when (e is CryptographicException || e is FormatException)
                {
                    throw fail(OID.Usm.DecryptionErrors, "Decryption failed: " + e.Message);
                }
            }
            else
            {
                scoped = outer.ReadConstructed(Ber.Sequence);
            }
            scoped.ReadOctets();
            security.ContextName = scoped.ReadOctets();
            var result = DecodePdu(scoped);
            result.Version = SnmpVersion.Three;
            result.MessageId = messageId;
            result.Security = security;
            result.Community = string.Empty;
            return result;
        }

        private static MessageBase DecodePdu(BerReader reader)
        {
            byte tag;
            var pdu = reader.ReadConstructed(out tag);
            MessageBase message;
            if (tag == Ber.TrapV1Pdu)
            {
                var trap = new TrapMessage();
                trap.Enterprise = pdu.ReadOid();
                byte addressTag;
                int start, length;
                pdu.Read(out addressTag, out start, out length);
                if (addressTag != Ber.IpAddress || length != 4) throw new FormatException("Bad agent address.");
                trap.AgentAddress = new IPAddress(pdu.Buffer.Skip(start).Take(4).ToArray()).ToString();
                trap.GenericTrap = (int)pdu.ReadInteger();
                trap.SpecificTrap = (int)pdu.ReadInteger();
                byte ticksTag;
                pdu.Read(out ticksTag, out start, out length);
                trap.TimeStamp = (uint)BerReader.Unsigned(pdu.Buffer, start, length);
                message = trap;
            }
            else
            {
                switch (tag)
                {
                    case Ber.GetPdu: message = new GetMessage(); break;
                    case Ber.GetNextPdu: message = new GetNextMessage(); break;
                    case Ber.SetPdu: message = new SetMessage(); break;
                    case Ber.ResponsePdu: message = new ResponseMessage(); break;
                    case Ber.TrapV2Pdu: message = new NotificationMessage(); break;
                    case Ber.InformPdu: message = new NotificationMessage { IsInform = true }; break;
                    case Ber.ReportPdu: message = new ReportMessage(); break;
                    default: throw new FormatException(string.Format("Unsupported PDU type 0x{0:X2}.", tag));
                }
                message.Id = (int)pdu.ReadInteger();
                var status = (int)pdu.ReadInteger();
                var index = (int)pdu.ReadInteger();
                var response = message as ResponseMessage;
                if (response != null)
                {
                    response.ErrorStatus = (ErrorStatus)status;
                    response.ErrorIndex = index;
                }
            }
            var bindings = pdu.ReadConstructed(Ber.Sequence);
            while (bindings.HasMore)
            {
                var binding = bindings.ReadConstructed(Ber.Sequence);
                var id = binding.ReadOid();
                byte valueTag;
                int valueStart, valueLength;
                binding.Read(out valueTag, out valueStart, out valueLength);
                message.Variables.Add(new Variable(id, SnmpValue.Decode(valueTag, binding.Buffer, valueStart, valueLength)));
            }
            return message;
        }

        /// <summary>The report an agent sends back for a failed v3 message.</summary>
        public static byte[] Report(UsmException failure, Engine engine)
        {
            var report = new ReportMessage { Id = failure.RequestId, MessageId = failure.MessageId, Version = SnmpVersion.Three };
            report.Variables.Add(new Variable(failure.Statistic + ".0", new Counter32(engine.Count(failure.Statistic))));
            var security = new Security { Username = failure.Security.Username };
            if (failure.Statistic == OID.Usm.NotInTimeWindows)
            {
                security.AuthenticationPassword = failure.Security.AuthenticationPassword;
                security.AuthenticationProtocol = failure.Security.AuthenticationProtocol;
            }
            report.Security = security;
            return EncodeV3(report, new EngineState { Id = engine.Id, Boots = engine.Boots, Time = engine.Time }, false);
        }
    }
}
