/*
 * Calls the Win32 service control manager in advapi32 through P/Invoke to create a service with a
 * description and an optional start, to delete a service, or to change only its start type. Each
 * of the three static methods opens a manager handle, then a service handle, and closes both
 * before returning, on the throw paths as well. Failures surface as exceptions rather than return
 * codes, so ServiceStarter wraps each call in try/catch and turns it into a bool.
 */
using System;
using System.Runtime.InteropServices;
using System.ServiceProcess;

namespace MultiServiceStarter
{
    public class ServiceInstaller
    {
// ReSharper disable RedundantNameQualifier
        [DllImport("advapi32.dll", EntryPoint = "ChangeServiceConfig2", SetLastError = true)]
        public static extern int ChangeServiceDescription(IntPtr hService, int dwInfoLevel, [MarshalAs(UnmanagedType.Struct)] ref SERVICE_DESCRIPTION lpInfo);
// ReSharper restore RedundantNameQualifier

// ReSharper disable InconsistentNaming
        public struct SERVICE_DESCRIPTION
// ReSharper restore InconsistentNaming
        {
// ReSharper disable InconsistentNaming
            public string lpDescription;
// ReSharper restore InconsistentNaming
        }

        /// <summary>
        /// With null machine and database names this connects to the local machine's active
        /// services database; a zero handle means failure.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern IntPtr OpenSCManager(string lpMachineName, string lpSCDB, int scParameter);

        [DllImport("Advapi32.dll", SetLastError = true)]
        public static extern IntPtr CreateService(IntPtr SC_HANDLE, string lpSvcName, string lpDisplayName,
         int dwDesiredAccess, int dwServiceType, int dwStartType, int dwErrorControl, string lpPathName,
         string lpLoadOrderGroup, int lpdwTagId, string lpDependencies, string lpServiceStartName, string lpPassword);
        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern void CloseServiceHandle(IntPtr SCHANDLE);

        /// <summary>
        /// Returns nonzero on success; InstallService passes an argument count of 0 and a null
        /// vector, so the service starts without arguments.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern int StartService(IntPtr SVHANDLE, int dwNumServiceArgs, string lpServiceArgVectors);

        /// <summary>
        /// Callers pass the desired access mask in the third argument, e.g. SERVICE_DELETE, or
        /// SERVICE_QUERY_CONFIG | SERVICE_CHANGE_CONFIG.
        /// </summary>
        [DllImport("advapi32.dll", SetLastError=true)]
        public static extern IntPtr OpenService(IntPtr SCHANDLE, string lpSvcName, int dwNumServiceArgs);

        [DllImport("advapi32.dll", SetLastError = true)]
        public static extern int DeleteService(IntPtr SVHANDLE);

        /// <summary>
        /// Win32 service-type, error-control, access-right, info-level and start-type values passed
        /// to the calls above.
        /// </summary>
        const int SERVICE_WIN32_OWN_PROCESS = 0x00000010;
        const int SERVICE_ERROR_NORMAL = 0x00000001;
        const int STANDARD_RIGHTS_REQUIRED = 0xF0000;
        const int SERVICE_QUERY_CONFIG = 0x0001;
        const int SERVICE_CHANGE_CONFIG = 0x0002;
        const int SERVICE_QUERY_STATUS = 0x0004;
        const int SERVICE_ENUMERATE_DEPENDENTS = 0x0008;
        const int SERVICE_START = 0x0010;
        const int SERVICE_STOP = 0x0020;
        const int SERVICE_PAUSE_CONTINUE = 0x0040;
        const int SERVICE_INTERROGATE = 0x0080;
        const int SERVICE_USER_DEFINED_CONTROL = 0x0100;
        const int SERVICE_DELETE = 0x10000;
        const int SC_MANAGER_CONNECT = 0x0001;
        const int SC_MANAGER_CREATE_SERVICE = 0x0002;
        const int SC_MANAGER_ENUMERATE_SERVICE = 0x0004;
        const int SC_MANAGER_LOCK = 0x0008;
        const int SC_MANAGER_QUERY_LOCK_STATUS = 0x0010;
        const int SC_MANAGER_MODIFY_BOOT_CONFIG = 0x0020;
        const int SERVICE_CONFIG_DESCRIPTION = 0x0001;
        const int SC_MANAGER_ALL_ACCESS = 0xF003F;
        const int SERVICE_ALL_ACCESS = 0xF01FF;
        const int SERVICE_AUTO_START = 2;
        const int SERVICE_MANUAL_START = 3;
        /// <summary>
        /// Typed uint because ChangeServiceConfig takes UInt32 values; passing it leaves that
        /// setting as it is.
        /// </summary>
        const uint SERVICE_NO_CHANGE = 0xFFFFFFFF;

        /// <summary>
        /// Returns false on failure; null strings and a zero tag pointer leave those settings
        /// unchanged.
        /// </summary>
        [DllImport("advapi32.dll", EntryPoint = "ChangeServiceConfig", CharSet = CharSet.Unicode, SetLastError = true)]
        public static extern bool ChangeServiceConfig(IntPtr hService, UInt32 nServiceType,
            UInt32 nStartType, UInt32 nErrorControl, string lpBinaryPathName,
            string lpLoadOrderGroup, IntPtr lpdwTagId, [In] char[] lpDependencies,
            string lpServiceStartName, string lpPassword, string lpDisplayName);

        /// <summary>
        /// Private, so the class is used only through its static methods.
        /// </summary>
        private ServiceInstaller() { }

        /// <summary>
        /// Creates the service with full access, own-process type and manual or automatic start,
        /// then sets its description and starts it if asked. A null svcUserName makes the service
        /// run as LocalSystem; ServiceStarter passes null credentials and start = false.
        /// </summary>
        public static void InstallService(string svcPath, string svcName, string svcDispName, string svcUserName, string svcPassword, bool start, bool IsManualStartType)
        {
            IntPtr sc_handle = IntPtr.Zero;
            IntPtr sh = IntPtr.Zero;
            try
            {
                // Create-service rights on the manager are enough for CreateService.
                IntPtr sc_hndl = sc_handle = OpenSCManager(null, null, SC_MANAGER_CREATE_SERVICE);
                if (sc_hndl == IntPtr.Zero)
                {
                    throw new Exception("OpenSCManager failed");
                }

                // Returns zero when, for example, a service with this name already exists; that
                // case becomes an exception.
                sh = CreateService(sc_handle, svcName, svcDispName,
                                       SERVICE_ALL_ACCESS, SERVICE_WIN32_OWN_PROCESS, IsManualStartType ? SERVICE_MANUAL_START : SERVICE_AUTO_START, SERVICE_ERROR_NORMAL,
                                       svcPath, null, 0, null, svcUserName, svcPassword);

                if (sh == IntPtr.Zero)
                {
                    throw new Exception("CreateService failed : " + svcName);
                }

                SERVICE_DESCRIPTION lpInfo;
                lpInfo.lpDescription = "snmp trap catcher service";
                var retVal = ChangeServiceDescription(sh, SERVICE_CONFIG_DESCRIPTION, ref lpInfo);
                // When start is true, the description result is overwritten, so only
                // StartService's result is checked; otherwise the description result is checked.
                if (start) retVal = StartService(sh, 0, null);

                // A zero result throws with no message; the finally block still releases both
                // handles.
                if (retVal == 0)
                {
                    throw new Exception();
                }
            }
            finally
            {
                if (sh != IntPtr.Zero)
                {
                    CloseServiceHandle(sh);
                }
                if (sc_handle != IntPtr.Zero)
                {
                    CloseServiceHandle(sc_handle);
                }
            }
        }

        /// <summary>
        /// Deletes the service by name, opening the manager with all access and the service with
        /// delete rights only. Windows marks the service for deletion and removes it once it has
        /// stopped and its handles are closed.
        /// </summary>
        public static void UnInstallService(string svcName)
        {

            // Opened before the try, so a failure here leaves nothing to release.
            IntPtr sc_hndl = OpenSCManager(null, null, SC_MANAGER_ALL_ACCESS);
            if (sc_hndl == IntPtr.Zero)
            {
                throw new Exception();
            }

            IntPtr svc_hndl = IntPtr.Zero;
            try
            {
                svc_hndl = OpenService(sc_hndl, svcName, SERVICE_DELETE);
                if (svc_hndl == IntPtr.Zero)
                {
                    throw new Exception();
                }

                if (DeleteService(svc_hndl) == 0)
                {
                    throw new Exception();
                }
            }
            finally
            {
                if (svc_hndl != IntPtr.Zero)
                {
                    CloseServiceHandle(svc_hndl);
                }
                CloseServiceHandle(sc_hndl);
            }

        }

        /// <summary>
        /// Changes only the start type; every other setting is passed as no-change or null.
        /// ServiceStartMode values match the Win32 start-type codes, so the cast passes them
        /// straight through: Manual becomes 3, the same as SERVICE_MANUAL_START, and Automatic
        /// becomes 2.
        /// </summary>
        public static void ChangeStartMode(string serivceName, ServiceStartMode mode)
        {
            var scm = OpenSCManager(null, null, SC_MANAGER_ALL_ACCESS);

            if (scm == IntPtr.Zero)
            {
                throw new ExternalException("Open Service Manager Error");
            }

            var service = OpenService(scm, serivceName, SERVICE_QUERY_CONFIG | SERVICE_CHANGE_CONFIG);

            // No finally block here, so the manager handle is closed by hand before throwing.
            if (service == IntPtr.Zero)
            {
                CloseServiceHandle(scm);
                throw new ExternalException("Open Service Error");
            }

            var result = ChangeServiceConfig(
                service,
                SERVICE_NO_CHANGE,
                (uint)mode,
                SERVICE_NO_CHANGE,
                null,
                null,
                IntPtr.Zero,
                null,
                null,
                null,
                null);

            // Both handles are closed on this failure path, and again below on success.
            if (!result)
            {
                CloseServiceHandle(service);
                CloseServiceHandle(scm);
                throw new ExternalException("Could not change service start type");
            }

            CloseServiceHandle(service);
            CloseServiceHandle(scm);
        }
    }
}
