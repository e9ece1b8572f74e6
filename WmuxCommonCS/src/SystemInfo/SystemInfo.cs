/*
 * Gathers facts about the host machine. NetWork resolves a host name through DNS and prints the
 * result, and it also builds a text listing of IP-enabled adapters from WMI. OSInfo reads the OS
 * version from Environment.OSVersion and the Win32 GetVersionEx call, and culture formats from
 * Windows Forms; PCInfo reads the Win32_ComputerSystem class. SysInfo's constructor calls these in
 * a fixed order ending with disks and then IP addresses, copying each result into a public field.
 * A failed disk load stops it before the IP list is read.
 */
using System;
using System.Diagnostics;
using System.Net;
using System.Runtime.InteropServices;
using System.Globalization;
using System.Management;
using System.Collections.Generic;
using System.Text;

namespace SystemInfo
{
    /// <summary>
    /// Network helpers whose only state is the line terminator, so any instance behaves the same.
    /// </summary>
    public class NetWork
    {
        /// <summary>
        /// Line terminator for every line ListIP appends.
        /// </summary>
        private const string CRLF = "\r\n";
        // Get IP address List Utility Method..
        public NetWork()
        { 
        }

        /// <summary>
        /// 지정된 호스트명, IP 주소에 대한 IPHostEntry 인스턴스를 전달한다.
        /// </summary>
        /// <param name="hostString">호스트명 또는 IP 주소</param>
        public void GetIpAddressList(string hostString)
        {		
            // Resolves hostString through DNS and prints the host name and each address to the
            // console without returning anything. Each failure is caught and printed as its source
            // and message, with socket and null-argument errors reported separately from others.
            try
            {	
                // Get DNS host information.
                IPHostEntry hostInfo = Dns.GetHostEntry(hostString);
            
                // Get the DNS host name.
                Console.WriteLine("Host name : " +  hostInfo.HostName);

                // Get the DNS IP addresses associated with the host.
                Console.WriteLine("IP address List : ");
                // Addresses print in the order DNS returned them.
                for( int index=0; index<hostInfo.AddressList.Length; index++ ) 
                    Console.WriteLine(hostInfo.AddressList[index]);
            }
            catch( System.Net.Sockets.SocketException socketException )	// 예외가 발생한 경우..
            {
                Console.WriteLine("SocketException caught!!!");
                Console.WriteLine("Source : " + socketException.Source);
                Console.WriteLine("Message : " + socketException.Message);	
            }
            catch( ArgumentNullException argumentException )	// 예외가 발생한 경우..
            {
                Console.WriteLine("ArgumentNullException caught!!!");
                Console.WriteLine("Source : " + argumentException.Source);
                Console.WriteLine("Message : " + argumentException.Message);	
            }
            catch( Exception exception )	// 예외가 발생한 경우..
            {
                Console.WriteLine("Exception caught!!!");
                Console.WriteLine("Source : " + exception.Source);
                Console.WriteLine("Message : " + exception.Message);	
            }	
        }
        /// <summary>
        /// Builds one text block: for each IP-enabled adapter from
        /// Win32_NetworkAdapterConfiguration, a description line followed by indented address,
        /// subnet and gateway lines. Returns null when the query or an adapter property read fails
        /// outside the inner handler.
        /// </summary>
        public string ListIP()
        {
            StringBuilder AllIP = new StringBuilder();
            try
            {
                ManagementClass mgmt = new ManagementClass("Win32_NetworkAdapterConfiguration");
                ManagementObjectCollection objects = mgmt.GetInstances();

                foreach (ManagementObject obj in objects)
                {
                    // The cast throws when the property is missing or null, and the outer catch
                    // then prints the error so the method returns null.
                    if ((bool)obj["ipEnabled"] == true)
                    {
                        CompareInfo compInfo = CultureInfo.InvariantCulture.CompareInfo;
                        // WMI returns these multi-valued properties as string arrays, which are
                        // null when the adapter has none.
                        string[] ipAddressArray = (string[])obj["IPAddress"];
                        string[] subnetArray = (string[])obj["IPSubnet"];
                        string[] gatewayArray = (string[])obj["DefaultIPGateway"];

                        AllIP.Append(obj["Description"]).Append(CRLF);
                        if (ipAddressArray != null)
                        {
                            try
                            {
                                for (int i = 0; i < ipAddressArray.Length; i++)
                                {
                                    // An address is skipped when its text already occurs anywhere
                                    // in the block built so far, so an address repeated on a later
                                    // adapter is listed once. The invariant-culture search is a
                                    // substring test that also covers description and mask lines.
                                    if (compInfo.LastIndexOf(AllIP.ToString(), ipAddressArray[i]) == -1)
                                    {
                                        AllIP.Append("    ").Append("Ip Address: ").Append(ipAddressArray[i]).Append(CRLF);
                                        if (subnetArray != null)
                                        {
                                            // Subnets are read at the same index as addresses. A
                                            // shorter subnet array throws, and the inner catch
                                            // then drops this adapter's remaining addresses while
                                            // keeping the text already appended.
                                            AllIP.Append("    ").Append("SubNet Mask: ").Append(subnetArray[i]).Append(CRLF);
                                        }
                                        // The length check keeps index i inside the gateway array
                                        // and omits the gateway line when no entry exists at that
                                        // position.
                                        if (gatewayArray != null && gatewayArray.Length > i)
                                        {
                                            AllIP.Append("    ").Append("Default Gateway: ").Append(gatewayArray[i]).Append(CRLF);
                                        }
                                    }
                                }
                            }
                            catch (Exception)
                            {
                            }
                        }
                    }
                }

                // The string is produced before the finally block runs, so clearing the builder
                // afterwards leaves the returned text intact.
                return AllIP.ToString();
            }
            catch (Exception exception)	// 예외가 발생한 경우..
            {
                Console.WriteLine("Exception caught!!!");
                Console.WriteLine("Source : " + exception.Source);
                Console.WriteLine("Message : " + exception.Message);
            }
            finally
            {
                AllIP.Remove(0, AllIP.Length);
                AllIP = null;
            }
            // Reached only after the outer catch has handled an exception.
            return null;
        }

    }

    /// <summary>
    /// Static OS queries: names and editions from version numbers and product flags, the
    /// service-pack text, version parts, and the current culture's display name and format
    /// settings.
    /// </summary>
    public class OSInfo
    {

        #region private 상수 (private const int ...)
        /// <summary>
        /// 윈도우 운영체제를 DSKTOP으로 사용
        /// </summary>
        private const int VER_NT_WORKSTATION = 1;
        /// <summary>
        /// 윈도우 운영체제를 Domain Controller로 사용
        /// </summary>
        private const int VER_NT_DOMAIN_CONTROLLER = 2;
        /// <summary>
        /// 윈도우 운영체제를 Server로 사용
        /// </summary>
        private const int VER_NT_SERVER = 3;
        /// <summary>
        /// Small business edition
        /// </summary>
        private const int VER_SUITE_SMALLBUSINESS = 1;
        /// <summary>
        /// Enterprise edition
        /// </summary>
        private const int VER_SUITE_ENTERPRISE = 2;
        /// <summary>
        /// Terminal Services edition
        /// </summary>
        private const int VER_SUITE_TERMINAL = 16;
        /// <summary>
        /// Datacenter edition
        /// </summary>
        private const int VER_SUITE_DATACENTER = 128;
        /// <summary>
        /// Terminal Services 단일 사용자 모드만 가능
        /// </summary>
        private const int VER_SUITE_SINGLEUSERTS = 256;
        /// <summary>
        /// XP Home edition
        /// </summary>
        private const int VER_SUITE_PERSONAL = 512;
        /// <summary>
        /// Blade 서버로 실행
        /// </summary>
        private const int VER_SUITE_BLADE = 1024;
        #endregion

        #region structure (private structure)
        /// <summary>
        /// Managed mirror of the Win32 OSVERSIONINFOEX structure, passed by reference to
        /// GetVersionEx. Fields marshal in declaration order, so their order and sizes must stay as
        /// they are, and szCSDVersion occupies an inline 128-character buffer.
        /// </summary>
        private struct OSVERSIONINFOEX
        {
            public int dwOSVersionInfoSize;
            public int dwMajorVersion;
            public int dwMinorVersion;
            public int dwBuildNumber;
            public int dwPlatformId;
            [MarshalAs(UnmanagedType.ByValTStr, SizeConst = 128)]
            public string szCSDVersion;
            public short wServicePackMajor;
            public short wServicePackMinor;
            public short wSuiteMask;
            public byte wProductType;
            public byte wReserved;
        }

        #endregion

        #region 정적 메소드 (public static)
        /// <summary>
        /// 운영체제를 DLL에서 가져온다.
        /// </summary>
        /// <param name="osVersionInfo">운영체제 구조체</param>
        /// <returns>운영체제 OK...NG...</returns>
        [DllImport("kernel32.dll")]
        private static extern bool GetVersionEx(ref OSVERSIONINFOEX osVersionInfo);

        /// <summary>
        /// DSKTOP, Server, Domain Controller를 이용하고 있는가 가져온다.
        /// </summary>
        /// <returns></returns>
        public static string GetProductType()
        {
            string isProduct = "";
            OSVERSIONINFOEX osvi = new OSVERSIONINFOEX();
            OperatingSystem ver = Environment.OSVersion;
            // GetVersionEx reads this size to know which structure layout it was given, so it must
            // be set before each call.
            osvi.dwOSVersionInfoSize = Marshal.SizeOf(typeof(OSVERSIONINFOEX));

            // 시스템을 가져다가 실패했을 경우에는 비워서 돌린다...
            if (!GetVersionEx(ref osvi))
                return isProduct;

            // The major version comes from Environment.OSVersion, while the product type and suite
            // mask come from the native structure. Major 4 distinguishes only workstation and
            // server.
            if (ver.Version.Major == 4)		// Windows 4.0
            {
                if (osvi.wProductType == VER_NT_WORKSTATION)
                    isProduct = " Workstation";
                else if (osvi.wProductType == VER_NT_SERVER)
                    isProduct = " Server";
            }
            else if (ver.Version.Major == 5)	// Windows 5.0
            {
                if (osvi.wProductType == VER_NT_WORKSTATION)
                {
                    // Each suite flag is tested by masking, so a mask of 514 contains the personal
                    // bit 512 and yields " Home Edition".
                    if ((osvi.wSuiteMask & VER_SUITE_PERSONAL) == VER_SUITE_PERSONAL)
                        isProduct = " Home Edition";
                    else
                        isProduct = " Professional";
                }
                else if (osvi.wProductType == VER_NT_SERVER || osvi.wProductType == VER_NT_DOMAIN_CONTROLLER)
                {
                    // On major 5, minor 0 uses server names and any other minor uses edition
                    // names. The blade bit maps to " Web Edition" only after the datacenter and
                    // enterprise bits are ruled out.
                    if (ver.Version.Minor == 0)
                    {
                        if ((osvi.wSuiteMask & VER_SUITE_DATACENTER) == VER_SUITE_DATACENTER)
                            isProduct = " Datacenter Server";
                        else if ((osvi.wSuiteMask & VER_SUITE_ENTERPRISE) == VER_SUITE_ENTERPRISE)
                            isProduct = " Advanced Server";
                        else
                            isProduct = " Server";
                    }
                    else
                    {
                        if ((osvi.wSuiteMask & VER_SUITE_DATACENTER) == VER_SUITE_DATACENTER)
                            isProduct = " Datacenter Edition";
                        else if ((osvi.wSuiteMask & VER_SUITE_ENTERPRISE) == VER_SUITE_ENTERPRISE)
                            isProduct = " Enterprise Edition";
                        else if ((osvi.wSuiteMask & VER_SUITE_BLADE) == VER_SUITE_BLADE)
                            isProduct = " Web Edition";
                        else
                            isProduct = " Standard Edition";
                    }
                }
            }
            // Every non-empty result starts with a space so it can be appended after the OS name.
            // Other major versions and unmatched product types leave it empty.
            return isProduct;
        }

        /// <summary>
        /// DSKTOP, Server, Domain Controller를 이용하고 있는가 가져온다.
        /// </summary>
        /// <returns>설치된 Operating System 종류</returns>
        public static int GetOsProductType()
        {
            OSVERSIONINFOEX osvi = new OSVERSIONINFOEX();
            osvi.dwOSVersionInfoSize = Marshal.SizeOf(typeof(OSVERSIONINFOEX));

            // 시스템을 가져다가 실패했을 경우에는 비워서 돌린다...
            if (!GetVersionEx(ref osvi))
                return -1;

            // Returns the raw product type, matching the VER_NT constants (1 workstation, 2 domain
            // controller, 3 server), or -1 when the call fails.
            return osvi.wProductType;
        }

        /// <summary>
        /// Windows Personal, Professional, Datacenter...
        /// 서비스팩 가져오기
        /// </summary>
        /// <returns></returns>
        public static string GetServicePack()
        {
            string isProduct = "";
            OSVERSIONINFOEX osvi = new OSVERSIONINFOEX();
            osvi.dwOSVersionInfoSize = Marshal.SizeOf(typeof(OSVERSIONINFOEX));

            // 시스템을 가져다가 실패했을 경우에는 비워서 돌린다...
            if (!GetVersionEx(ref osvi))
                return isProduct;

            // The leading space matches GetProductType, and an empty CSD string yields a single
            // space.
            isProduct = " " + osvi.szCSDVersion;
            return isProduct;
        }

        /// <summary>
        /// 운영체제 가져오기...
        /// 시작은 Windows 95 Gold, OEM 단계부터...
        /// </summary>
        /// <returns>운영체제</returns>
        public static string GetName()
        {
            // Names the OS from the platform and version numbers, and any combination without a
            // case keeps "UNKNOWN".
            OperatingSystem ver = Environment.OSVersion;
            string isOs = "UNKNOWN";

            switch (ver.Platform)
            {
                case PlatformID.Win32Windows:
                    // On the Win32Windows platform only the minor version is examined, for 0, 10
                    // and 90.
                    switch (ver.Version.Minor)
                    {
                        case 0:
                            isOs = "Windows 95";
                            break;
                        case 10:
                            if (ver.Version.Revision.ToString() == "2222A")
                                isOs = "Windows 98 Second Edition";
                            else
                                isOs = "Windows 98";
                            break;
                        case 90:
                            isOs = "Windows Me";
                            break;
                    }
                    break;
                case PlatformID.Win32NT:
                    switch (ver.Version.Major)
                    {
                        case 3:
                            isOs = "Windows NT 3.51";
                            break;
                        case 4:
                            isOs = "Windows NT 4.0";
                            break;
                        case 5:
                            if (ver.Version.Minor == 0)	// 5.0
                            {
                                isOs = "Windows 2000";
                            }
                            else if (ver.Version.Minor == 1)	// 5.1
                            {
                                isOs = "Windows XP";
                            }
                            else if (ver.Version.Minor == 2)	// 5.2
                            {
                                isOs = "Windows Server 2003";
                            }
                            break;
                        // Every 6.x version maps to this one name, and majors above 6 stay
                        // "UNKNOWN".
                        case 6:
                            isOs = "Windows Longhorn";
                            break;
                    }
                    break;
            }
            return isOs;
        }

        /// <summary>
        /// 버전을 가져온다...
        /// </summary>
        /// <returns></returns>
        public static string Version
        {
            // Gives four dot-separated parts: major, minor, build and revision.
            get { return Environment.OSVersion.Version.ToString(); }
        }
        /// <summary>
        /// 메이저 버전
        /// </summary>
        public static int MajorVersion
        {
            get { return Environment.OSVersion.Version.Major; }
        }
        /// <summary>
        /// 마인너 버전
        /// </summary>
        public static int MinorVersion
        {
            get { return Environment.OSVersion.Version.Minor; }
        }
        /// <summary>
        /// 빌드 버전
        /// </summary>
        public static int BuildVersion
        {
            get { return Environment.OSVersion.Version.Build; }
        }
        /// <summary>
        /// 수정 버전
        /// </summary>
        public static int RevisionVersion
        {
            get { return Environment.OSVersion.Version.Revision; }
        }

        /// <summary>
        /// 나라 설정을 조정한다.
        /// 한국은 ko, KR
        /// 미국은 en, US
        /// 일본은 ja, JP
        /// 중국은 zh, CN
        /// 그외는 Appendix B : Language Codes and Country/Region Codes에서 살펴보자..
        /// MSDN : http://msdn2.microsoft.com/en-us/library/ms693062.aspx
        /// </summary>
        /// <returns>나라 설정 (ko-KR)</returns>
        public static string Culture
        {
            get
            {
                // Windows Forms' Application.CurrentCulture returns the current thread's culture,
                // so the result follows whatever culture that thread uses. DisplayName is the
                // culture's localized full name.
                return System.Windows.Forms.Application.CurrentCulture.DisplayName;
            }
        }
        /// <summary>
        /// 간편 날짜 설정
        /// </summary>
        public static string ShortDate
        {
            // This and the other format properties read the same thread culture as Culture, so
            // they stay consistent with it.
            get { return System.Windows.Forms.Application.CurrentCulture.DateTimeFormat.ShortDatePattern.ToString(); }
        }
        /// <summary>
        /// 전체 날짜 설정
        /// </summary>
        public static string LongDate
        {
            get { return System.Windows.Forms.Application.CurrentCulture.DateTimeFormat.LongDatePattern.ToString(); }
        }
        /// <summary>
        /// 간편 시간 설정
        /// </summary>
        public static string ShortTime
        {
            get { return System.Windows.Forms.Application.CurrentCulture.DateTimeFormat.ShortTimePattern.ToString(); }
        }

        /// <summary>
        /// 숫자 구분자 설정
        /// </summary>
        public static string NumberSeparator
        {
            get { return System.Windows.Forms.Application.CurrentCulture.NumberFormat.NumberDecimalSeparator.ToString(); }
        }
        #endregion
    }

    /// <summary>
    /// PC 정보를 가져온다.
    /// </summary>
    public class PCInfo : IDisposable
    {
        #region 멤버 변수 (public ...)
        /// <summary>
        /// 제조사
        /// </summary>
        public string Manufacturer;
        /// <summary>
        /// 모형
        /// </summary>
        public string Model;
        /// <summary>
        /// 시스템 형식
        /// </summary>
        public string SystemType;
        /// <summary>
        /// 메모리 총량
        /// </summary>
        public string TotalPhysicalMemory;
        #endregion

        #region 생성자
        /// <summary>
        /// Runs a WMI query against Win32_ComputerSystem during construction. With several
        /// instances the last one's values remain, and a null property throws out of the
        /// constructor.
        /// </summary>
        public PCInfo()
        {
            // Initialize instance for the ManagementObjectSearcher
            ManagementObjectSearcher mos = new ManagementObjectSearcher("SELECT * FROM Win32_ComputerSystem");
            foreach (ManagementObject mo in mos.Get())
            {
                Manufacturer = mo["manufacturer"].ToString();
                Model = mo["model"].ToString();
                SystemType = mo["systemtype"].ToString();
                TotalPhysicalMemory = mo["totalphysicalmemory"].ToString();
            }
        }

        #endregion

        #region IDispoable 멤버

        /// <summary>
        /// Releases nothing. The explicit implementation is reachable only through an IDisposable
        /// reference, as the using block in SysInfo does.
        /// </summary>
        void IDisposable.Dispose()
        {
        }

        #endregion


    }

    /// <summary>
    /// 시스템 정보
    /// </summary>
    public class SysInfo
    {
        #region 멤버 변수
        /// <summary>
        /// Filled by the constructor, and its Load result decides whether the IP list is read.
        /// </summary>
        public DiskCollection DiskColl;
        public string OSName;
        public string OSVersion;
        public string OSServicePack;
        public string OSProductType;
        public string OSCulture;
        public string OSNumberSeparator;
        public string OSShortDate;
        public string OSLongDate;
        public string OSShortTime;

        public string OSLocation;
        public string OSNonUnicodeLanguage;
        public string WSMachineName;
        public string WSUserDomainName;
        public string WSUserName;
        public string PRODName;
        public string PRODPath;
        public string PRODVersion;
        /// <summary>
        /// Memory figures in bytes for the current process, taken once at construction.
        /// </summary>
        public long MEMWorkingSet;
        public long MEMMaxWorkingSet;
        public long MEMMinWorkingSet;
        public long MEMVirtualMemorySize;
        public long MEMPeakVirtualMemorySize;
        public string PCManufacturer;
        public string PCModel;
        public string PCSystemType;
        public string PCTotalPhysicalMemory;
        /// <summary>
        /// Adapter listing from NetWork.ListIP. It stays null when disk loading fails or the WMI
        /// query fails.
        /// </summary>
        public string IPAddressList;
        #endregion

        #region 생성자
        /// <summary>
        /// Fills the fields in a fixed order: OS facts, PC facts, environment and product details,
        /// process memory, disks, then IP addresses. An exception from any step other than ListIP
        /// escapes the constructor.
        /// </summary>
        public SysInfo()
        {
            OSName = SystemInfo.OSInfo.GetName();
            OSVersion = SystemInfo.OSInfo.Version;
            OSServicePack = SystemInfo.OSInfo.GetServicePack();
            OSProductType = SystemInfo.OSInfo.GetProductType();
            OSCulture = SystemInfo.OSInfo.Culture;
            OSNumberSeparator = SystemInfo.OSInfo.NumberSeparator;
            OSShortDate = SystemInfo.OSInfo.ShortDate;
            OSLongDate = SystemInfo.OSInfo.LongDate;
            OSShortTime = SystemInfo.OSInfo.ShortTime;

            // The using block calls PCInfo's explicit Dispose after the values are copied.
            using (SystemInfo.PCInfo pc = new PCInfo())
            {
                PCManufacturer = pc.Manufacturer;
                PCModel = pc.Model;
                PCSystemType = pc.SystemType;
                PCTotalPhysicalMemory = pc.TotalPhysicalMemory;
            }

            WSMachineName = System.Environment.MachineName;	// To avoid cross-thread call to WSMachineName
            WSUserDomainName = System.Environment.UserDomainName;
            WSUserName = System.Environment.UserName;
            PRODName = System.Windows.Forms.Application.ProductName;
            PRODVersion = System.Windows.Forms.Application.ProductVersion;
            PRODPath = System.Windows.Forms.Application.StartupPath;	// To avoid cross-thread call to PRODPath

            // The using releases the Process object's handle once the memory figures are copied.
            using (System.Diagnostics.Process thisProc = System.Diagnostics.Process.GetCurrentProcess())
            {
                MEMWorkingSet = thisProc.WorkingSet64;
                // MaxWorkingSet and MinWorkingSet are IntPtr values, widened here to long.
                MEMMaxWorkingSet = thisProc.MaxWorkingSet.ToInt64();
                MEMMinWorkingSet = thisProc.MinWorkingSet.ToInt64();
                MEMVirtualMemorySize = thisProc.VirtualMemorySize64;
                MEMPeakVirtualMemorySize = thisProc.PeakVirtualMemorySize64;
            }

            // A new instance has no collection yet, so this creates one here.
            if (DiskColl == null)
                DiskColl = new DiskCollection();

            // A false result ends construction early and leaves IPAddressList null.
            if (!DiskColl.Load())
                return;

            NetWork net = new NetWork();
            // IP 목록 가져오기..
            IPAddressList = net.ListIP();
        }
        #endregion
    }
}
