// Contract code for NmsToolsComm.thrift (struct StarterParams), in the shape of the Thrift C#
// generator: required fields in the constructor, optional ones with an isset flag.
using System.Collections.Generic;
using Thrift.Protocol;

namespace NmsToolsComm.Thrift
{
    public partial class StarterParams
    {
        private string _ProxyIp;
        private int _ProxyPort;
        private List<DevicesAccess> _DevicesAccessList;

        /// <summary>
        /// Version and Feature have no isset flags. Read throws unless both arrive on the wire, and
        /// Write omits each one only when it is null.
        /// </summary>
        public string Version { get; set; }
        public string Feature { get; set; }

        /// <summary>
        /// Each setter marks its __isset flag even when the value is null or 0. For example,
        /// setting ProxyPort = 0 makes Write send field 4 with the value 0.
        /// </summary>
        public string ProxyIp { get { return _ProxyIp; } set { __isset.ProxyIp = true; _ProxyIp = value; } }
        public int ProxyPort { get { return _ProxyPort; } set { __isset.ProxyPort = true; _ProxyPort = value; } }
        public List<DevicesAccess> DevicesAccessList { get { return _DevicesAccessList; } set { __isset.DevicesAccessList = true; _DevicesAccessList = value; } }

        /// <summary>
        /// All flags start false, and only the property setters set them, including the setters
        /// called from Read. Write checks these flags to decide which optional fields go on the
        /// wire.
        /// </summary>
        public Isset __isset;

        public struct Isset
        {
            public bool ProxyIp, ProxyPort, DevicesAccessList;
        }

        public StarterParams()
        {
        }

        /// <summary>
        /// Sets the two fields that Read treats as required; the optional ones stay unset.
        /// </summary>
        public StarterParams(string Version, string Feature) : this()
        {
            this.Version = Version;
            this.Feature = Feature;
        }

        public void Read(TProtocol iprot)
        {
            // These local flags follow the required fields 1 and 2 through the loop and are
            // checked only after the whole struct has been read.
            bool isset_Version = false, isset_Feature = false;
            iprot.ReadStructBegin();
            while (true)
            {
                var field = iprot.ReadFieldBegin();
                if (field.Type == TType.Stop) break;
                // A field matches only when both its ID and its wire type match. A known ID with
                // an unexpected type falls through to Skip like an unknown field.
                if (field.ID == 1 && field.Type == TType.String)
                {
                    Version = iprot.ReadString();
                    isset_Version = true;
                }
                else if (field.ID == 2 && field.Type == TType.String)
                {
                    Feature = iprot.ReadString();
                    isset_Feature = true;
                }
                else if (field.ID == 3 && field.Type == TType.String)
                {
                    ProxyIp = iprot.ReadString();
                }
                else if (field.ID == 4 && field.Type == TType.I32)
                {
                    ProxyPort = iprot.ReadI32();
                }
                else if (field.ID == 5 && field.Type == TType.List)
                {
                    var list = iprot.ReadListBegin();
                    // The capacity comes from the count in the list header. If field 5 appears
                    // again, a fresh list replaces the earlier one.
                    DevicesAccessList = new List<DevicesAccess>(list.Count);
                    for (var i = 0; i < list.Count; i++)
                    {
                        var elem = new DevicesAccess();
                        elem.Read(iprot);
                        DevicesAccessList.Add(elem);
                    }
                    iprot.ReadListEnd();
                }
                else
                {
                    // Skipping the value of an unknown or mistyped field keeps the stream
                    // positioned at the next field header.
                    TProtocolUtil.Skip(iprot, field.Type);
                }
                iprot.ReadFieldEnd();
            }
            iprot.ReadStructEnd();
            // The check comes after ReadStructEnd, so the stream is already past this struct when
            // it throws. For example, input holding only fields 1 and 3 ends here with a
            // TProtocolException.
            if (!isset_Version || !isset_Feature)
                throw new TProtocolException("StarterParams: a required field (Version, Feature) is missing");
        }

        public void Write(TProtocol oprot)
        {
            oprot.WriteStructBegin(new TStruct("StarterParams"));
            // Passing isset = true means the required strings are left out only when they are
            // null.
            WriteString(oprot, "Version", 1, Version, true);
            WriteString(oprot, "Feature", 2, Feature, true);
            WriteString(oprot, "ProxyIp", 3, ProxyIp, __isset.ProxyIp);
            if (__isset.ProxyPort)
            {
                oprot.WriteFieldBegin(new TField("ProxyPort", TType.I32, 4));
                oprot.WriteI32(ProxyPort);
                oprot.WriteFieldEnd();
            }
            // The list is written only when it is both non-null and flagged. The element type
            // Struct and the count come first, and Read uses them to size its loop.
            if (DevicesAccessList != null && __isset.DevicesAccessList)
            {
                oprot.WriteFieldBegin(new TField("DevicesAccessList", TType.List, 5));
                oprot.WriteListBegin(new TList(TType.Struct, DevicesAccessList.Count));
                foreach (var elem in DevicesAccessList) elem.Write(oprot);
                oprot.WriteListEnd();
                oprot.WriteFieldEnd();
            }
            // The stop marker ends the field sequence; Read's loop breaks on it.
            oprot.WriteFieldStop();
            oprot.WriteStructEnd();
        }

        /// <summary>A string field, left out when null or not set.</summary>
        internal static void WriteString(TProtocol oprot, string name, short id, string value, bool isset)
        {
            // A field is written only when it is both non-null and flagged. An empty string is
            // still written.
            if (value == null || !isset) return;
            oprot.WriteFieldBegin(new TField(name, TType.String, id));
            oprot.WriteString(value);
            oprot.WriteFieldEnd();
        }
    }
}
