// Missing piece of the project: the WinSNMP (wsnmp32.dll) declarations that SnmpApiHelper calls,
// written from those calls and the structs in SnmpPrimitivesStructs.cs. wsnmp32.dll exists only on
// Windows, so the trap catcher that uses it (CTrapCatcherFromTrapService) is a Windows path.
using System;
using System.Runtime.InteropServices;

namespace WmuxSnmpMng
{
    /// <summary>
    /// Declarations of WinSNMP functions imported from wsnmp32.dll. Session, entity, context, PDU
    /// and variable-binding-list handles come back as IntPtr, and each is released through the
    /// matching SnmpClose or SnmpFree call.
    /// </summary>
    internal static class SnmpApi
    {
        private const string Dll = "wsnmp32.dll";

        /// <summary>
        /// A delegate instance passed to SnmpCreateSession must stay referenced from managed code
        /// for as long as the session exists, or the garbage collector may collect it while native
        /// code still calls it.
        /// </summary>
        [UnmanagedFunctionPointer(CallingConvention.StdCall)]
        public delegate SNMPAPI_STATUS SnmpCallback(IntPtr session, IntPtr hwnd, int msg, uint wparam, uint lparam, IntPtr data);

        /// <summary>
        /// Must be called before any other function here; SnmpCleanup is its counterpart once all
        /// sessions are closed.
        /// </summary>
        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpStartup(out int majorVersion, out int minorVersion, out int level, out int translateMode, out int retransmitMode);

        [DllImport(Dll)]
        public static extern IntPtr SnmpCreateSession(IntPtr hWnd, int wMsg, SnmpCallback callback, IntPtr clientData);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpRegister(IntPtr session, IntPtr srcEntity, IntPtr dstEntity, IntPtr context, IntPtr notification, int state);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpClose(IntPtr session);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpCleanup();

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpSetRetransmitMode(SNMPAPI_RETRANSMIT mode);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpSetTranslateMode(SNMPAPI_TRANSLATE mode);

        /// <summary>
        /// Each handle returned here belongs to the caller and is released with SnmpFreeEntity,
        /// SnmpFreeContext or SnmpFreePdu.
        /// </summary>
        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpRecvMsg(IntPtr session, out IntPtr srcEntity, out IntPtr dstEntity, out IntPtr context, out IntPtr pdu);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpContextToStr(IntPtr context, ref SMIOCTETS str);

        /// <summary>
        /// The buffer is unmanaged memory of size bytes allocated by the caller, and the text is
        /// written into it.
        /// </summary>
        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpEntityToStr(IntPtr entity, int size, IntPtr buffer);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpOidToStr(ref SMIOID oid, int size, IntPtr buffer);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpGetPduData(IntPtr pdu, out int pduType, out int requestId, out int errorStatus, out int errorIndex, out IntPtr varBindList);

        /// <summary>
        /// The variable count comes back through the status value rather than an out parameter.
        /// </summary>
        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpCountVbl(IntPtr vbl);

        /// <summary>
        /// The returned name and value descriptors are released with SnmpFreeDescriptor.
        /// </summary>
        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpGetVb(IntPtr vbl, int index, ref SMIOID name, ref SMIVALUE value);

        /// <summary>
        /// The two overloads let the same export free either an octet-string or an OID descriptor;
        /// syntax tells the native side which kind it is.
        /// </summary>
        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpFreeDescriptor(int syntax, ref SMIOCTETS descriptor);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpFreeDescriptor(int syntax, ref SMIOID descriptor);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpFreeContext(IntPtr context);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpFreeEntity(IntPtr entity);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpFreePdu(IntPtr pdu);

        [DllImport(Dll)]
        public static extern SNMPAPI_STATUS SnmpFreeVbl(IntPtr vbl);
    }
}
