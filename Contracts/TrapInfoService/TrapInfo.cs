// Contract code for TrapInfo.thrift (struct TrapInfo), in the shape of the Thrift C# generator.
using Thrift.Protocol;

namespace TrapInfo.Thrift
{
    public partial class TrapInfo
    {
        /// <summary>
        /// These are backing fields for the four optional strings; writes go through the setters so
        /// that the __isset flags stay in step.
        /// </summary>
        private string _User;
        private string _Password;
        private string _AuthProtocol;
        private string _PrivProtocol;

        public string User
        {
            get { return _User; }
            // Assigning null still sets the flag, but WriteString leaves null values out anyway.
            set { __isset.User = true; _User = value; }
        }

        public string Password
        {
            get { return _Password; }
            set { __isset.Password = true; _Password = value; }
        }

        public string AuthProtocol
        {
            get { return _AuthProtocol; }
            set { __isset.AuthProtocol = true; _AuthProtocol = value; }
        }

        public string PrivProtocol
        {
            get { return _PrivProtocol; }
            set { __isset.PrivProtocol = true; _PrivProtocol = value; }
        }

        /// <summary>
        /// All flags start false. A TrapInfo built without setting any property therefore writes an
        /// empty struct.
        /// </summary>
        public Isset __isset;

        public struct Isset
        {
            public bool User;
            public bool Password;
            public bool AuthProtocol;
            public bool PrivProtocol;
        }

        /// <summary>
        /// No field is required here. A struct without fields reads back with all four properties
        /// null and all flags false.
        /// </summary>
        public void Read(TProtocol iprot)
        {
            iprot.ReadStructBegin();
            while (true)
            {
                var field = iprot.ReadFieldBegin();
                if (field.Type == TType.Stop) break;
                // The wire type is checked before the ID, so any non-string field is skipped
                // whatever its ID.
                if (field.Type != TType.String)
                {
                    TProtocolUtil.Skip(iprot, field.Type);
                }
                else
                {
                    switch (field.ID)
                    {
                        case 1: User = iprot.ReadString(); break;
                        case 2: Password = iprot.ReadString(); break;
                        case 3: AuthProtocol = iprot.ReadString(); break;
                        case 4: PrivProtocol = iprot.ReadString(); break;
                        // Unknown string fields, such as ID 5, are skipped so the loop stays
                        // aligned.
                        default: TProtocolUtil.Skip(iprot, field.Type); break;
                    }
                }
                iprot.ReadFieldEnd();
            }
            iprot.ReadStructEnd();
        }

        public void Write(TProtocol oprot)
        {
            oprot.WriteStructBegin(new TStruct("TrapInfo"));
            // The IDs 1 to 4 written here must match the cases in Read's switch.
            WriteString(oprot, "User", 1, User, __isset.User);
            WriteString(oprot, "Password", 2, Password, __isset.Password);
            WriteString(oprot, "AuthProtocol", 3, AuthProtocol, __isset.AuthProtocol);
            WriteString(oprot, "PrivProtocol", 4, PrivProtocol, __isset.PrivProtocol);
            oprot.WriteFieldStop();
            oprot.WriteStructEnd();
        }

        private static void WriteString(TProtocol oprot, string name, short id, string value, bool isset)
        {
            // A field is written only when it is both flagged and non-null.
            if (value == null || !isset) return;
            oprot.WriteFieldBegin(new TField(name, TType.String, id));
            oprot.WriteString(value);
            oprot.WriteFieldEnd();
        }
    }
}
