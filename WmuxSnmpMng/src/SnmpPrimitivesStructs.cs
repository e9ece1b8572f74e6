/*
 * Mirrors the WinSNMP C structures and constants so SnmpApiHelper can pass them to native calls
 * and read the results. SnmpApiHelper passes SMIOCTETS, SMIOID and SMIVALUE by ref, chooses a
 * reading from the SNMPAPI_SYNTAX tag, compares results against SNMPAPI_STATUS, and filters PDUs
 * by SNMPAPI_PDU. Field order, offsets and enum values must match the native layout exactly.
 */
using System;
using System.Runtime.InteropServices;

namespace WmuxSnmpMng
{
    [StructLayout(LayoutKind.Sequential)]
    public struct SMIOCTETS
    {
        /// <summary>
        /// Byte count of the buffer at octets; the helper reads exactly this many bytes and then
        /// frees the buffer with SnmpFreeDescriptor.
        /// </summary>
        public UInt32 size;
        public IntPtr octets;
    }

    // OID value (nsap is special)
    [StructLayout(LayoutKind.Sequential)]
    public struct SMIOID
    {
        public UInt32 size;
        /// <summary>
        /// The shown code never reads this pointer itself; it passes the whole struct to
        /// SnmpOidToStr and then frees it.
        /// </summary>
        public IntPtr dwords;
    }

    //SNMP variable MIL value
    [StructLayout(LayoutKind.Explicit)]
    public struct SMIVALUE
    {
        [FieldOffset(0)]
        public SNMPAPI_SYNTAX type;
        /// <summary>
        /// val starts at byte 4, directly after the 4-byte type tag.
        /// </summary>
        [FieldOffset(4)]
        public SMIVUNION val;
    }

    //SNMP variable MIL presentation union
    [StructLayout(LayoutKind.Explicit)]
    public struct SMIVUNION
    {
        /// <summary>
        /// Every member overlays offset 0, so only the one matching the type tag holds meaningful
        /// data, e.g. uNumber for TIMETICKS and hNumber for CNTR64.
        /// </summary>
        [FieldOffset(0)]
        public Int32 sNumber;
        [FieldOffset(0)]
        public UInt32 uNumber;
        [FieldOffset(0)]
        public Int64 hNumber;
        [FieldOffset(0)]
        public SMIOCTETS str;
        [FieldOffset(0)]
        public SMIOID oid;
        [FieldOffset(0)]
        public Byte empty;
    }

    [StructLayout(LayoutKind.Sequential)]
    public struct VENDORINFO
    {
        /// <summary>
        /// Each string is marshalled as an inline character array of the stated length rather than
        /// as a pointer.
        /// </summary>
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
        public string vendorName;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 64)]
        public string vendorContact;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string vendorVersionId;
        [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 32)]
        public string vendorVersionDate;
        public Int32 vendorEnterprise;
    };

    public enum SNMPAPI_RETRANSMIT
    {
        SNMPAPI_OFF = 0,
        SNMPAPI_ON = 1,
    }

    public enum SNMPAPI_TRANSLATE
    {
        SNMPAPI_TRANSLATED = 0,
        SNMPAPI_UNTRANSLATED_V1 = 1,
        /// <summary>
        /// The helper selects this mode at startup.
        /// </summary>
        SNMPAPI_UNTRANSLATED_V2 = 2,
    }

    // SNMPAPI_STATUS_CODES

    public enum SNMPAPI_STATUS : uint
    {
        /// <summary>
        /// SnmpCountVbl returns its count through this type, so the helper treats any non-failure
        /// value as a count, e.g. 3 reads as three bindings even though 3 is also CONTEXT_INVALID.
        /// </summary>
        SNMPAPI_FAILURE = 0,
        SNMPAPI_SUCCESS,
        SNMPAPI_ALLOC_ERROR,
        SNMPAPI_CONTEXT_INVALID,
        SNMPAPI_CONTEXT_UNKNOWN,
        SNMPAPI_ENTITY_INVALID,
        SNMPAPI_ENTITY_UNKNOWN,
        SNMPAPI_INDEX_INVALID,
        SNMPAPI_NOOP,
        SNMPAPI_OID_INVALID,
        SNMPAPI_OPERATION_INVALID,
        SNMPAPI_OUTPUT_TRUNCATED,
        SNMPAPI_PDU_INVALID,
        SNMPAPI_SESSION_INVALID,
        SNMPAPI_SYNTAX_INVALID,
        SNMPAPI_VBL_INVALID,
        SNMPAPI_MODE_INVALID,
        SNMPAPI_SIZE_INVALID,
        SNMPAPI_NOT_INITIALIZED,
        SNMPAPI_MESSAGE_INVALID,
        SNMPAPI_HWND_INVALID,
        SNMPAPI_OTHER_ERROR = 99,

        /// <summary>
        /// Transport-layer codes restart at 100 and count up to TL_PDU_TOO_BIG at 109.
        /// </summary>
        SNMPAPI_TL_NOT_INITIALIZED = 100,
        SNMPAPI_TL_NOT_SUPPORTED,
        SNMPAPI_TL_NOT_AVAILABLE,
        SNMPAPI_TL_RESOURCE_ERROR,
        SNMPAPI_TL_UNDELIVERABLE,
        SNMPAPI_TL_SRC_INVALID,
        SNMPAPI_TL_INVALID_PARAM,
        SNMPAPI_TL_IN_USE,
        SNMPAPI_TL_TIMEOUT,
        SNMPAPI_TL_PDU_TOO_BIG,
        SNMPAPI_TL_OTHER = 199

    }

    // !!! these values equal standard MIB values since the response pdu can contain
    // !!! any of these error codes
    public enum SNMPAPI_ERROR_STATUS
    {
        /// <summary>
        /// Members count up from 0 to INCONSISTENTNAME at 18, so inserting one would shift every
        /// later code.
        /// </summary>
        SNMP_ERROR_NOERROR = 0,
        SNMP_ERROR_TOOBIG,
        SNMP_ERROR_NOSUCHNAME,
        SNMP_ERROR_BADVALUE,
        SNMP_ERROR_READONLY,
        SNMP_ERROR_GENERR,
        SNMP_ERROR_NOACCESS,
        SNMP_ERROR_WRONGTYPE,
        SNMP_ERROR_WRONGLENGTH,
        SNMP_ERROR_WRONGENCODING,
        SNMP_ERROR_WRONGVALUE,
        SNMP_ERROR_NOCREATION,
        SNMP_ERROR_INCONSISTENTVALUE,
        SNMP_ERROR_RESOURCEUNAVAILABLE,
        SNMP_ERROR_COMMITFAILED,
        SNMP_ERROR_UNDOFAILED,
        SNMP_ERROR_AUTHORIZATIONERROR,
        SNMP_ERROR_NOTWRITABLE,
        SNMP_ERROR_INCONSISTENTNAME
    }

    // SNMPAPI_VALUE_SYNTAX

    public enum SNMPAPI_SYNTAX
    {
        SNMP_SYNTAX_SEQUENCE = 0x30,
        SNMP_SYNTAX_INT = 2,
        /// <summary>
        /// INT32 is an alias of INT, so a switch case on INT also matches INT32.
        /// </summary>
        SNMP_SYNTAX_INT32 = SNMP_SYNTAX_INT,
        SNMP_SYNTAX_BITS = 3,
        SNMP_SYNTAX_OCTETS = 4,
        SNMP_SYNTAX_NULL = 5,
        SNMP_SYNTAX_OID = 6,
        SNMP_SYNTAX_IPADDR = 0x40,
        /// <summary>
        /// These follow IPADDR by increment: CNTR32 is 0x41 and UINT32 is 0x47.
        /// </summary>
        SNMP_SYNTAX_CNTR32,
        SNMP_SYNTAX_GAUGE32,
        SNMP_SYNTAX_TIMETICKS,
        SNMP_SYNTAX_OPAQUE,
        SNMP_SYNTAX_NSAPADDR,
        SNMP_SYNTAX_CNTR64,
        SNMP_SYNTAX_UINT32,
        SNMP_SYNTAX_NOSUCHOBJECT = 0x80,
        /// <summary>
        /// NOSUCHINSTANCE is 0x81 and ENDOFMIBVIEW is 0x82; the helper renders all three exception
        /// syntaxes as "(null)".
        /// </summary>
        SNMP_SYNTAX_NOSUCHINSTANCE,
        SNMP_SYNTAX_ENDOFMIBVIEW
    }

    // PDU_TYPES

    public enum SNMPAPI_PDU
    {
        SNMP_PDU_GET = 160,
        SNMP_PDU_GETNEXT = 161,
        SNMP_PDU_RESPONSE = 162,
        SNMP_PDU_SET = 163,
        SNMP_PDU_V1TRAP = 164,
        SNMP_PDU_GETBULK = 165,
        SNMP_PDU_INFORM = 166,
        /// <summary>
        /// Only this type raises ReceivedTrap; any other type, V1TRAP at 164 included, only has its
        /// binding list freed.
        /// </summary>
        SNMP_PDU_TRAP = 167
    }
}
