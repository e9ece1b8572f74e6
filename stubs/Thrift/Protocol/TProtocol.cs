// Stand-in for Thrift.Protocol of the old synchronous Apache Thrift C# library: TProtocol,
// TBinaryProtocol, the header structs (TMessage, TStruct, TField, TList, TSet, TMap), TType,
// TMessageType and TProtocolUtil.Skip - the members that the generated contracts call.
using System;
using System.Text;
using Thrift.Transport;

namespace Thrift.Protocol
{
    public enum TType : byte
    {
        Stop = 0, Void = 1, Bool = 2, Byte = 3, Double = 4, I16 = 6, I32 = 8, I64 = 10,
        String = 11, Struct = 12, Map = 13, Set = 14, List = 15
    }

    public enum TMessageType
    {
        Call = 1, Reply = 2, Exception = 3, Oneway = 4
    }

    public struct TMessage
    {
        public TMessage(string name, TMessageType type, int seqid) : this()
        {
            Name = name;
            Type = type;
            SeqID = seqid;
        }

        public string Name { get; set; }
        public TMessageType Type { get; set; }
        public int SeqID { get; set; }
    }

    public struct TStruct
    {
        public TStruct(string name) : this() { Name = name; }
        public string Name { get; set; }
    }

    public struct TField
    {
        public TField(string name, TType type, short id) : this()
        {
            Name = name;
            Type = type;
            ID = id;
        }

        public string Name { get; set; }
        public TType Type { get; set; }
        public short ID { get; set; }
    }

    public struct TList
    {
        public TList(TType elementType, int count) : this()
        {
            ElementType = elementType;
            Count = count;
        }

        public TType ElementType { get; set; }
        public int Count { get; set; }
    }

    public struct TSet
    {
        public TSet(TType elementType, int count) : this()
        {
            ElementType = elementType;
            Count = count;
        }

        public TType ElementType { get; set; }
        public int Count { get; set; }
    }

    public struct TMap
    {
        public TMap(TType keyType, TType valueType, int count) : this()
        {
            KeyType = keyType;
            ValueType = valueType;
            Count = count;
        }

        public TType KeyType { get; set; }
        public TType ValueType { get; set; }
        public int Count { get; set; }
    }

    public abstract class TProtocol
    {
        protected TProtocol(TTransport trans)
        {
            Transport = trans;
        }

        public TTransport Transport { get; private set; }

        /// <summary>
        /// Apache Thrift's TProtocol also declares WriteBool, WriteI64, WriteDouble and the set and
        /// map begin and end writers, but this stub declares none of them, so only the writes
        /// listed here can be made.
        /// </summary>
        public abstract void WriteMessageBegin(TMessage message);
        public abstract void WriteMessageEnd();
        public abstract void WriteStructBegin(TStruct struc);
        public abstract void WriteStructEnd();
        public abstract void WriteFieldBegin(TField field);
        public abstract void WriteFieldEnd();
        public abstract void WriteFieldStop();
        public abstract void WriteListBegin(TList list);
        public abstract void WriteListEnd();
        public abstract void WriteByte(sbyte b);
        public abstract void WriteI16(short i16);
        public abstract void WriteI32(int i32);
        public abstract void WriteString(string s);
        public abstract void WriteBinary(byte[] b);

        public abstract TMessage ReadMessageBegin();
        public abstract void ReadMessageEnd();
        public abstract TStruct ReadStructBegin();
        public abstract void ReadStructEnd();
        public abstract TField ReadFieldBegin();
        public abstract void ReadFieldEnd();
        public abstract TList ReadListBegin();
        public abstract void ReadListEnd();
        public abstract TSet ReadSetBegin();
        public abstract void ReadSetEnd();
        public abstract TMap ReadMapBegin();
        public abstract void ReadMapEnd();
        public abstract bool ReadBool();
        public abstract sbyte ReadByte();
        public abstract short ReadI16();
        public abstract int ReadI32();
        public abstract long ReadI64();
        public abstract double ReadDouble();
        public abstract string ReadString();
        public abstract byte[] ReadBinary();
    }

    /// <summary>
    /// Thrift's binary protocol: big-endian numbers, length-prefixed strings, strict message
    /// headers on write; on read both strict and old (non-strict) headers are accepted.
    /// </summary>
    public class TBinaryProtocol : TProtocol
    {
        private const uint VERSION_MASK = 0xffff0000;
        private const uint VERSION_1 = 0x80010000;

        private readonly byte[] _buf = new byte[8];

        public TBinaryProtocol(TTransport trans) : base(trans) { }

        public override void WriteMessageBegin(TMessage message)
        {
            WriteI32(unchecked((int)(VERSION_1 | (uint)message.Type)));
            WriteString(message.Name);
            WriteI32(message.SeqID);
        }

        public override void WriteMessageEnd() { }
        public override void WriteStructBegin(TStruct struc) { }
        public override void WriteStructEnd() { }

        public override void WriteFieldBegin(TField field)
        {
            WriteByte((sbyte)field.Type);
            WriteI16(field.ID);
        }

        public override void WriteFieldEnd() { }

        public override void WriteFieldStop()
        {
            WriteByte((sbyte)TType.Stop);
        }

        public override void WriteListBegin(TList list)
        {
            WriteByte((sbyte)list.ElementType);
            WriteI32(list.Count);
        }

        public override void WriteListEnd() { }

        public override void WriteByte(sbyte b)
        {
            _buf[0] = (byte)b;
            Transport.Write(_buf, 0, 1);
        }

        public override void WriteI16(short i16)
        {
            WriteBigEndian(i16, 2);
        }

        public override void WriteI32(int i32)
        {
            WriteBigEndian(i32, 4);
        }

        public override void WriteString(string s)
        {
            // A null string is written here as an empty one (a zero length prefix), unlike Apache
            // Thrift, where Encoding.UTF8.GetBytes(null) throws ArgumentNullException.
            WriteBinary(Encoding.UTF8.GetBytes(s ?? string.Empty));
        }

        public override void WriteBinary(byte[] b)
        {
            WriteI32(b.Length);
            Transport.Write(b, 0, b.Length);
        }

        public override TMessage ReadMessageBegin()
        {
            var size = ReadI32();
            if (size < 0)
            {
                if (((uint)size & VERSION_MASK) != VERSION_1)
                    throw new TProtocolException("Bad version in ReadMessageBegin: " + size);
                var name = ReadString();
                return new TMessage(name, (TMessageType)(size & 0xff), ReadI32());
            }
            var oldName = Encoding.UTF8.GetString(ReadBytes(size));
            var type = (TMessageType)ReadByte();
            return new TMessage(oldName, type, ReadI32());
        }

        public override void ReadMessageEnd() { }

        public override TStruct ReadStructBegin()
        {
            return new TStruct();
        }

        public override void ReadStructEnd() { }

        public override TField ReadFieldBegin()
        {
            var type = (TType)ReadByte();
            return new TField(null, type, type == TType.Stop ? (short)0 : ReadI16());
        }

        public override void ReadFieldEnd() { }

        public override TList ReadListBegin()
        {
            var type = (TType)ReadByte();
            return new TList(type, ReadCount());
        }

        public override void ReadListEnd() { }

        public override TSet ReadSetBegin()
        {
            var type = (TType)ReadByte();
            return new TSet(type, ReadCount());
        }

        public override void ReadSetEnd() { }

        public override TMap ReadMapBegin()
        {
            var keyType = (TType)ReadByte();
            var valueType = (TType)ReadByte();
            return new TMap(keyType, valueType, ReadCount());
        }

        public override void ReadMapEnd() { }

        public override bool ReadBool()
        {
            return ReadByte() == 1;
        }

        public override sbyte ReadByte()
        {
            Transport.ReadAll(_buf, 0, 1);
            return (sbyte)_buf[0];
        }

        public override short ReadI16()
        {
            return (short)ReadBigEndian(2);
        }

        public override int ReadI32()
        {
            return (int)ReadBigEndian(4);
        }

        public override long ReadI64()
        {
            return ReadBigEndian(8);
        }

        public override double ReadDouble()
        {
            return BitConverter.Int64BitsToDouble(ReadI64());
        }

        public override string ReadString()
        {
            return Encoding.UTF8.GetString(ReadBinary());
        }

        public override byte[] ReadBinary()
        {
            return ReadBytes(ReadCount());
        }

        private int ReadCount()
        {
            var count = ReadI32();
            if (count < 0) throw new TProtocolException("Negative length: " + count);
            return count;
        }

        private byte[] ReadBytes(int length)
        {
            var bytes = new byte[length];
            Transport.ReadAll(bytes, 0, length);
            return bytes;
        }

        private void WriteBigEndian(long value, int size)
        {
            for (var i = size - 1; i >= 0; i--)
            {
                _buf[i] = (byte)value;
                value >>= 8;
            }
            Transport.Write(_buf, 0, size);
        }

        private long ReadBigEndian(int size)
        {
            Transport.ReadAll(_buf, 0, size);
            long value = 0;
            for (var i = 0; i < size; i++) value = (value << 8) | _buf[i];
            // Sign-extend the shorter widths.
            var shift = 64 - 8 * size;
            return (value << shift) >> shift;
        }
    }

    /// <summary>
    /// This stub's exception carries only a message, unlike Apache Thrift's TProtocolException,
    /// which also carries a type code such as BAD_VERSION or NEGATIVE_SIZE.
    /// </summary>
    public class TProtocolException : TException
    {
        public TProtocolException(string message) : base(message) { }
    }

    public static class TProtocolUtil
    {
        /// <summary>Reads and drops one value of the given type (fields a reader does not know).</summary>
        public static void Skip(TProtocol prot, TType type)
        {
            switch (type)
            {
                case TType.Bool: prot.ReadBool(); break;
                case TType.Byte: prot.ReadByte(); break;
                case TType.I16: prot.ReadI16(); break;
                case TType.I32: prot.ReadI32(); break;
                case TType.I64: prot.ReadI64(); break;
                case TType.Double: prot.ReadDouble(); break;
                case TType.String: prot.ReadBinary(); break;
                case TType.Struct:
                    prot.ReadStructBegin();
                    while (true)
                    {
                        var field = prot.ReadFieldBegin();
                        if (field.Type == TType.Stop) break;
                        Skip(prot, field.Type);
                        prot.ReadFieldEnd();
                    }
                    prot.ReadStructEnd();
                    break;
                case TType.Map:
                    var map = prot.ReadMapBegin();
                    for (var i = 0; i < map.Count; i++)
                    {
                        Skip(prot, map.KeyType);
                        Skip(prot, map.ValueType);
                    }
                    prot.ReadMapEnd();
                    break;
                case TType.Set:
                    var set = prot.ReadSetBegin();
                    for (var i = 0; i < set.Count; i++) Skip(prot, set.ElementType);
                    prot.ReadSetEnd();
                    break;
                case TType.List:
                    var list = prot.ReadListBegin();
                    for (var i = 0; i < list.Count; i++) Skip(prot, list.ElementType);
                    prot.ReadListEnd();
                    break;
                default:
                    throw new TProtocolException("Cannot skip type " + type);
            }
        }
    }
}
