// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): the SNMP value types of namespace Dart.Snmp.SimpleType
// that the callers build (OctetString, Integer, Gauge, IpAddress, Opaque) and the others a reply can carry.
using System;
using System.Globalization;
using System.Linq;
using System.Text;

namespace Dart.Snmp.SimpleType
{
    /// <summary>A value of a variable binding: its BER tag and content.</summary>
    public abstract class SnmpValue
    {
        internal abstract byte Tag { get; }

        internal abstract byte[] Content();

        internal byte[] Encode()
        {
            return Ber.Tlv(Tag, Content());
        }

        internal static SnmpValue Decode(byte tag, byte[] buffer, int start, int length)
        {
            var content = new byte[length];
            Buffer.BlockCopy(buffer, start, content, 0, length);
            switch (tag)
            {
                case Ber.Integer: return new Integer((int)BerReader.Signed(buffer, start, length));
                case Ber.OctetString: return new OctetString(content);
                case Ber.Null:
                case Ber.NoSuchObject:
                case Ber.NoSuchInstance:
                case Ber.EndOfMibView: return new Null(tag);
                case Ber.ObjectId: return new ObjectIdentifier(Ber.OidFromContent(buffer, start, length));
                case Ber.IpAddress: return new IpAddress(content);
                case Ber.Counter32: return new Counter32((uint)BerReader.Unsigned(buffer, start, length));
                case Ber.Gauge32: return new Gauge((uint)BerReader.Unsigned(buffer, start, length));
                case Ber.TimeTicks: return new TimeTicks((uint)BerReader.Unsigned(buffer, start, length));
                case Ber.Opaque: return new Opaque(content);
                case Ber.Counter64: return new Counter64(BerReader.Unsigned(buffer, start, length));
                default: throw new FormatException(string.Format("Unknown value type 0x{0:X2}.", tag));
            }
        }

        internal static string Hex(byte[] bytes)
        {
            return string.Join(" ", bytes.Select(b => b.ToString("X2", CultureInfo.InvariantCulture)));
        }
    }

    /// <summary>INTEGER (Integer32).</summary>
    public class Integer : SnmpValue
    {
        public Integer(int value) { Value = value; }

        /// <summary>Parses a decimal number; throws FormatException/OverflowException when it is none.</summary>
        public Integer(string value) : this(int.Parse(value.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture)) { }

        public int Value { get; private set; }

        internal override byte Tag { get { return Ber.Integer; } }

        internal override byte[] Content() { return Ber.SignedContent(Value); }

        public override string ToString() { return Value.ToString(CultureInfo.InvariantCulture); }
    }

    /// <summary>OCTET STRING: text or bytes.</summary>
    public class OctetString : SnmpValue
    {
        public OctetString(string value) { Value = Encoding.UTF8.GetBytes(value ?? string.Empty); }

        public OctetString(byte[] value) { Value = value ?? new byte[0]; }

        public byte[] Value { get; private set; }

        internal override byte Tag { get { return Ber.OctetString; } }

        internal override byte[] Content() { return Value; }

        /// <summary>The text when the bytes are readable text, else the bytes in hex ("00 1A 2B").</summary>
        public override string ToString()
        {
            try
            {
                var text = new UTF8Encoding(false, true).GetString(Value);
                if (text.All(c => c >= ' ' || c == '\t' || c == '\r' || c == '\n')) return text;
            }
            catch (ArgumentException)
            {
            }
            return Hex(Value);
        }
    }

    /// <summary>Opaque: bytes the agent wraps as they are.</summary>
    public class Opaque : SnmpValue
    {
        public Opaque(byte[] value) { Value = value ?? new byte[0]; }

        public byte[] Value { get; private set; }

        internal override byte Tag { get { return Ber.Opaque; } }

        internal override byte[] Content() { return Value; }

        public override string ToString() { return Hex(Value); }
    }

    /// <summary>Base of the unsigned 32-bit application types.</summary>
    public abstract class Unsigned32 : SnmpValue
    {
        protected Unsigned32(uint value) { Value = value; }

        public uint Value { get; private set; }

        internal override byte[] Content() { return Ber.UnsignedContent(Value); }

        public override string ToString() { return Value.ToString(CultureInfo.InvariantCulture); }
    }

    /// <summary>Gauge32 (also Unsigned32).</summary>
    public class Gauge : Unsigned32
    {
        public Gauge(uint value) : base(value) { }

        public Gauge(string value) : base(uint.Parse(value.Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture)) { }

        internal override byte Tag { get { return Ber.Gauge32; } }
    }

    /// <summary>Counter32.</summary>
    public class Counter32 : Unsigned32
    {
        public Counter32(uint value) : base(value) { }

        internal override byte Tag { get { return Ber.Counter32; } }
    }

    /// <summary>TimeTicks: hundredths of a second; ToString gives the plain number.</summary>
    public class TimeTicks : Unsigned32
    {
        public TimeTicks(uint value) : base(value) { }

        internal override byte Tag { get { return Ber.TimeTicks; } }
    }

    /// <summary>Counter64.</summary>
    public class Counter64 : SnmpValue
    {
        public Counter64(ulong value) { Value = value; }

        public ulong Value { get; private set; }

        internal override byte Tag { get { return Ber.Counter64; } }

        internal override byte[] Content() { return Ber.UnsignedContent(Value); }

        public override string ToString() { return Value.ToString(CultureInfo.InvariantCulture); }
    }

    /// <summary>IpAddress (IPv4, four bytes).</summary>
    public class IpAddress : SnmpValue
    {
        public IpAddress(string value)
        {
            var address = System.Net.IPAddress.Parse(value.Trim());
            if (address.AddressFamily != System.Net.Sockets.AddressFamily.InterNetwork)
            {
                throw new FormatException("'" + value + "' is not an IPv4 address.");
            }
            Value = address.GetAddressBytes();
        }

        public IpAddress(byte[] value)
        {
            if (value == null || value.Length != 4) throw new FormatException("An IpAddress has four bytes.");
            Value = value;
        }

        public byte[] Value { get; private set; }

        internal override byte Tag { get { return Ber.IpAddress; } }

        internal override byte[] Content() { return Value; }

        public override string ToString() { return new System.Net.IPAddress(Value).ToString(); }
    }

    /// <summary>OBJECT IDENTIFIER, dotted ("1.3.6.1...").</summary>
    public class ObjectIdentifier : SnmpValue
    {
        public ObjectIdentifier(string value)
        {
            Ber.OidContent(value);
            Value = value.Trim().TrimStart('.');
        }

        public string Value { get; private set; }

        internal override byte Tag { get { return Ber.ObjectId; } }

        internal override byte[] Content() { return Ber.OidContent(Value); }

        public override string ToString() { return Value; }
    }

    /// <summary>NULL, and the SNMPv2 exceptions noSuchObject, noSuchInstance and endOfMibView.</summary>
    public class Null : SnmpValue
    {
        private readonly byte _tag;

        public Null() : this(Ber.Null) { }

        internal Null(byte tag) { _tag = tag; }

        internal override byte Tag { get { return _tag; } }

        internal override byte[] Content() { return new byte[0]; }

        public bool IsNoSuchObject { get { return _tag == Ber.NoSuchObject; } }

        public bool IsNoSuchInstance { get { return _tag == Ber.NoSuchInstance; } }

        public bool IsEndOfMibView { get { return _tag == Ber.EndOfMibView; } }

        public static Null NoSuchObject() { return new Null(Ber.NoSuchObject); }

        public static Null NoSuchInstance() { return new Null(Ber.NoSuchInstance); }

        public static Null EndOfMibView() { return new Null(Ber.EndOfMibView); }

        public override string ToString()
        {
            switch (_tag)
            {
                case Ber.NoSuchObject: return "noSuchObject";
                case Ber.NoSuchInstance: return "noSuchInstance";
                case Ber.EndOfMibView: return "endOfMibView";
                default: return string.Empty;
            }
        }
    }
}
