// Contract code for NmsToolsComm.thrift (struct DevicesAccess), in the shape of the Thrift C#
// generator: required fields in the constructor, optional ones with an isset flag.
using Thrift.Protocol;

namespace NmsToolsComm.Thrift
{
    public partial class DevicesAccess
    {
        /// <summary>
        /// Backing fields for the optional strings. Each setter below also raises the matching
        /// __isset flag, so even assigning null counts as set.
        /// </summary>
        private string _ReadComunity;
        private string _WriteCommunity;
        private string _TrapCommunity;
        private string _AuthUsername;
        private string _AuthPassword;
        private string _AuthType;
        private string _EncryptUsername;
        private string _EncryptPassword;
        private string _EncryptType;
        private string _TrapUsername;
        private string _TrapPassword;

        /// <summary>
        /// Required fields are plain auto-properties with no isset flag; Read checks that they
        /// arrived instead.
        /// </summary>
        public string DeviceType { get; set; }
        public string Ip { get; set; }
        public int Port { get; set; }
        public string Protocol { get; set; }

        public string ReadComunity { get { return _ReadComunity; } set { __isset.ReadComunity = true; _ReadComunity = value; } }
        public string WriteCommunity { get { return _WriteCommunity; } set { __isset.WriteCommunity = true; _WriteCommunity = value; } }
        public string TrapCommunity { get { return _TrapCommunity; } set { __isset.TrapCommunity = true; _TrapCommunity = value; } }
        public string AuthUsername { get { return _AuthUsername; } set { __isset.AuthUsername = true; _AuthUsername = value; } }
        public string AuthPassword { get { return _AuthPassword; } set { __isset.AuthPassword = true; _AuthPassword = value; } }
        public string AuthType { get { return _AuthType; } set { __isset.AuthType = true; _AuthType = value; } }
        public string EncryptUsername { get { return _EncryptUsername; } set { __isset.EncryptUsername = true; _EncryptUsername = value; } }
        public string EncryptPassword { get { return _EncryptPassword; } set { __isset.EncryptPassword = true; _EncryptPassword = value; } }
        public string EncryptType { get { return _EncryptType; } set { __isset.EncryptType = true; _EncryptType = value; } }
        public string TrapUsername { get { return _TrapUsername; } set { __isset.TrapUsername = true; _TrapUsername = value; } }
        public string TrapPassword { get { return _TrapPassword; } set { __isset.TrapPassword = true; _TrapPassword = value; } }

        /// <summary>
        /// This is a public struct field, so every flag starts false on a new object and can be
        /// changed directly. Write passes each optional field's flag to StarterParams.WriteString.
        /// </summary>
        public Isset __isset;

        public struct Isset
        {
            public bool ReadComunity, WriteCommunity, TrapCommunity, AuthUsername, AuthPassword, AuthType,
                EncryptUsername, EncryptPassword, EncryptType, TrapUsername, TrapPassword;
        }

        public DevicesAccess()
        {
        }

        /// <summary>
        /// Sets only the four required fields; the parameterless constructor leaves them null and
        /// Port at 0.
        /// </summary>
        public DevicesAccess(string DeviceType, string Ip, int Port, string Protocol) : this()
        {
            this.DeviceType = DeviceType;
            this.Ip = Ip;
            this.Port = Port;
            this.Protocol = Protocol;
        }

        /// <summary>
        /// Reads fields in any order until Stop, tracking the four required ones in locals.
        /// Optional fields go through their setters, so their __isset flags are raised as they
        /// arrive. Fields read before a failed required check stay assigned on this object.
        /// </summary>
        public void Read(TProtocol iprot)
        {
            bool isset_DeviceType = false, isset_Ip = false, isset_Port = false, isset_Protocol = false;
            iprot.ReadStructBegin();
            while (true)
            {
                var field = iprot.ReadFieldBegin();
                if (field.Type == TType.Stop) break;
                // Port is the only non-string field. A field 3 sent as a string falls into the
                // switch default and is skipped, which leaves isset_Port false, so Read throws.
                if (field.ID == 3 && field.Type == TType.I32)
                {
                    Port = iprot.ReadI32();
                    isset_Port = true;
                }
                else if (field.Type != TType.String)
                {
                    // Any other non-string field is skipped whatever its ID.
                    TProtocolUtil.Skip(iprot, field.Type);
                }
                else
                {
                    switch (field.ID)
                    {
                        case 1: DeviceType = iprot.ReadString(); isset_DeviceType = true; break;
                        case 2: Ip = iprot.ReadString(); isset_Ip = true; break;
                        case 4: Protocol = iprot.ReadString(); isset_Protocol = true; break;
                        case 5: ReadComunity = iprot.ReadString(); break;
                        case 6: WriteCommunity = iprot.ReadString(); break;
                        case 7: TrapCommunity = iprot.ReadString(); break;
                        case 8: AuthUsername = iprot.ReadString(); break;
                        case 9: AuthPassword = iprot.ReadString(); break;
                        case 10: AuthType = iprot.ReadString(); break;
                        case 11: EncryptUsername = iprot.ReadString(); break;
                        case 12: EncryptPassword = iprot.ReadString(); break;
                        case 13: EncryptType = iprot.ReadString(); break;
                        case 14: TrapUsername = iprot.ReadString(); break;
                        case 15: TrapPassword = iprot.ReadString(); break;
                        // Unknown string field IDs are skipped, so a sender with extra fields can
                        // still be read.
                        default: TProtocolUtil.Skip(iprot, field.Type); break;
                    }
                }
                // Runs for every field, whether read or skipped, before the next header.
                iprot.ReadFieldEnd();
            }
            iprot.ReadStructEnd();
            // For example, a struct carrying only DeviceType, Ip and Protocol is read to the end
            // and then throws here, because Port never arrived.
            if (!isset_DeviceType || !isset_Ip || !isset_Port || !isset_Protocol)
                throw new TProtocolException("DevicesAccess: a required field (DeviceType, Ip, Port, Protocol) is missing");
        }

        /// <summary>
        /// Writes fields in ID order 1 to 15. The required strings pass true as the flag, Port is
        /// written directly as I32, and each optional field passes its own __isset flag.
        /// </summary>
        public void Write(TProtocol oprot)
        {
            oprot.WriteStructBegin(new TStruct("DevicesAccess"));
            StarterParams.WriteString(oprot, "DeviceType", 1, DeviceType, true);
            StarterParams.WriteString(oprot, "Ip", 2, Ip, true);
            oprot.WriteFieldBegin(new TField("Port", TType.I32, 3));
            oprot.WriteI32(Port);
            oprot.WriteFieldEnd();
            StarterParams.WriteString(oprot, "Protocol", 4, Protocol, true);
            StarterParams.WriteString(oprot, "ReadComunity", 5, ReadComunity, __isset.ReadComunity);
            StarterParams.WriteString(oprot, "WriteCommunity", 6, WriteCommunity, __isset.WriteCommunity);
            StarterParams.WriteString(oprot, "TrapCommunity", 7, TrapCommunity, __isset.TrapCommunity);
            StarterParams.WriteString(oprot, "AuthUsername", 8, AuthUsername, __isset.AuthUsername);
            StarterParams.WriteString(oprot, "AuthPassword", 9, AuthPassword, __isset.AuthPassword);
            StarterParams.WriteString(oprot, "AuthType", 10, AuthType, __isset.AuthType);
            StarterParams.WriteString(oprot, "EncryptUsername", 11, EncryptUsername, __isset.EncryptUsername);
            StarterParams.WriteString(oprot, "EncryptPassword", 12, EncryptPassword, __isset.EncryptPassword);
            StarterParams.WriteString(oprot, "EncryptType", 13, EncryptType, __isset.EncryptType);
            StarterParams.WriteString(oprot, "TrapUsername", 14, TrapUsername, __isset.TrapUsername);
            StarterParams.WriteString(oprot, "TrapPassword", 15, TrapPassword, __isset.TrapPassword);
            // The stop marker ends the field list that Read loops over.
            oprot.WriteFieldStop();
            oprot.WriteStructEnd();
        }
    }
}
