/*
 * Backs up, opens, restores and regenerates unit software packages, exchanging files with a unit's
 * flash disk over FTP and with local temp folders keyed by the current process ID. A backup
 * mirrors the unit's files into a local tree, writes swu.xml, then zips the tree and encrypts it
 * into the caller's file; opening a package reverses this by decrypting and unzipping into the
 * source folder, from which RestoreFilesToTarget uploads the files chosen by a site object that
 * CreateNewSiteObject picks from project type and CPU. During transfers an IP is registered in a
 * lock-guarded dictionary that a 30-second timer scans, re-pinging each unit whose last ping is
 * over 9 minutes old. That dictionary is created only by the first StartSecurityTimer call, so the
 * timer must be started before any method that registers or removes an IP. GenerateNewFiles starts
 * a batch script in the unit's target folder and polls every second for the marker files it
 * writes.
 */
using Caliburn.Micro;
using ICSharpCode.SharpZipLib.Zip;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.NetworkInformation;
using System.Text;
using System.Threading;
using System.Timers;
using System.Xml;
using System.Xml.XPath;
using WmuxCommonCS;
using WorkingModes = WmuxCommonCS.BLConsts.WorkingModes;
using WmuxDALCommon;
using WmuxDALIntefaces;
using ZalmeRio;

namespace BrireNor.WinForm
{
	public static class CSWUHandler
	{
		/// <summary>
		/// Package folder names. GetSourceType returns them with a leading backslash as the
		/// subfolder under each IP's target folder, PackageSWU cuts zip entry names at them, and
		/// UnPackageSWU swaps them for the extraction folder.
		/// </summary>
		public const string SWU_1000_NAME = "SWU_1k";

		public const string SWU_2000_NAME = "SWU_2k";

		public const string SWU_5000_NAME = "SWU_5k";

		public const string SWU_GSS_NAME = "SWU_gs";

		/// <summary>
		/// Holds the same text whose prefix GenerateNewFiles requires in finish.txt or error.txt to
		/// count the script run as successful.
		/// </summary>
		internal const string STATUS_OK = "OK";

		/// <summary>
		/// A package's FlashDisk folder can hold a BTS tree and a CPE tree; the
		/// RenameHighLinkDirectory overloads rename the kept one to HIGHLINK_DEF and delete the
		/// other.
		/// </summary>
		private const string HIGHLINK_BTS = "Highlink_BTS";

		private const string HIGHLINK_CPE = "Highlink_CPE";

		private const string HIGHLINK_DEF = "HighLink";

		public const string FTP_USER_NAME = "renrelor";

		// The units' FTP password and the package key come from configuration (app settings
		// swuftppassword and swupackagekey, 018 App.config).
		public static string FTP_PASSWORD { get { return GlobalMethods.GetAppSettingsKey("swuftppassword"); } }

		/// <summary>
		/// Key passed to CAESCryptoNEW both when a backup is encrypted and when a .swu or .backup
		/// package is decrypted, so both sides must read the same setting. It is read again on
		/// every access.
		/// </summary>
		private static string SwuPackageKey { get { return GlobalMethods.GetAppSettingsKey("swupackagekey"); } }

		public const int BACKUPING_SOFTWARE_TIMEOUT = 30;

		public const int RESTORING_FULL_SOFTWARE_TIMEOUT = 100;

		public const int RESTORING_CONFIG_SOFTWARE_TIMEOUT = 30;

		/// <summary>
		/// Remote root on the unit. Every remote path in this class is this root followed by one of
		/// the relative paths below, which begin with "/".
		/// </summary>
		public const string SWU_ODU_ROOT_FOLDER = "/flashDisk/HighLink";

		/// <summary>
		/// First of the six main-binary names. DownloadFilesFromTarget probes them from vxComp
		/// onward, while InitSiteObject checks oduComp first, so the two use different orders.
		/// </summary>
		public const string SWU_ODU_VXCOMP_PATH = "/Bin/vxComp";

		public const string SWU_ODU_ODUCOMP_PATH = "/Bin/oduComp";

		public const string SWU_ODU_ODUCOMPPQ2_PATH = "/Bin/oduCompPQ2";

		public const string SWU_ODU_ODUCOMPPQ2_LOW_PATH = "/Bin/oduCompPQ2L";

		public const string SWU_ODU_ODUCOMPPQ2_U_LOW_PATH = "/Bin/uOduCompPQ2L";

		public const string SWU_ODU_ODUCOMPP1010_PATH = "/Bin/oduCompP10";

		public const string SWU_ODU_IDUCOMP_PATH = "/Bin/IduComp";

		public const string SWU_ODU_IDUARJ_PATH = "/Bin/idu.arj";

		public const string SWU_ODU_CFG_INI_PATH = "/CFG/cfg.ini";

		public const string SWU_ODU_MIB_LNK_PATH = "/MNG/MibLnk.txt";

		/// <summary>
		/// Temporary name given to MibLnk.txt when it is moved from the BTS tree into the CPE tree
		/// for a 2000-to-5000 conversion.
		/// </summary>
		public const string SWU_ODU_MIB_LNK_PATH_TEMP = "/MNG/_MibLnk.txt";

		public const string SWU_ODU_DEVICE_INI_PATH = "/Config/Odu/device.ini";

		public const string SWU_ODU_DEFAULTS_INI_PATH = "/Config/Defaults/defaults.ini";

		public const string SWU_ODU_DEFAULTS_INI_PATH_TEMP = "/Config/Defaults/_defaults.ini";

		public const string SWU_ODU_COMBOBANDS_INI_PATH = "/Config/Defaults/ComboBands.ini";

		/// <summary>
		/// Unlike the other relative paths, this one already uses backslashes and needs no "/"
		/// replacement.
		/// </summary>
		public const string SWU_ODU_COMBOBANDS4_WRITE_INI_PATH = "\\Config\\Defaults\\ComboBand4write.ini";

		/// <summary>
		/// Starts with a backslash so it can be appended straight to a folder path.
		/// </summary>
		public const string SWU_PACKAGE_XML_NAME = "\\swu.xml";

		/// <summary>
		/// Name of the configuration XML written beside swu.xml when a backup carries one.
		/// </summary>
		public const string SWU_PACKAGE_BACKUP_NAME = "\\ConfigurationData.bckp";

		public const string SWU_ODU_IDUCOMP880_PATH = "/Bin/IduComp880";

		/// <summary>
		/// Suffix appended to a site's backup file name on the unit; RestoreFilesToTarget renames
		/// the file to it before a full upgrade and deletes it once the ODU binaries are uploaded.
		/// </summary>
		public const string SWU_ODU_RC_EXT = "Rc";

		public const string SWU_ODU_WICOMP_PATH = "/MNG/WIComp";

		public const string SWU_ODU_WICOMPOEM_PATH = "/MNG/WICompOEM";

		/// <summary>
		/// Maps each registered unit IP to the time it was last pinged. It is null until InitTimer
		/// runs, and every access locks on the dictionary itself.
		/// </summary>
		private static Dictionary<string, DateTime> m_IPAddressesSecurityTimes;

		/// <summary>
		/// Fires every 30 seconds once started; its handler re-pings registered IPs.
		/// </summary>
		private static System.Timers.Timer m_timerSecurity;

		/// <summary>
		/// Characters rejected in an IP address by both RunPerlScript overloads, because the
		/// address is placed on a batch-file command line.
		/// </summary>
		private static readonly char[] m_shellSpecialChars = new char[] { '&', '|', '<', '>', '^', '"', '%', '(', ')', '\r', '\n' };

		/// <summary>
		/// Name the carrier defaults file takes in the CPE tree; the BTS tree holds it as
		/// SWU_ODU_CARRIER_DEFAULTS_INI_PATH.
		/// </summary>
		public const string SWU_ODU_CARRIER_DEAFULTS_INI_PATH_TEMP = "/Config/Defaults/Carrier1_defaults.ini";

		public const string SWU_ODU_CARRIER_DEFAULTS_INI_PATH = "/Config/Defaults/Carrier1Defaults.ini";

		/// <summary>
		/// Folder a package is extracted into, unique to this process and without a trailing
		/// backslash. Example: with process ID 4120 it is "&lt;temp&gt;\SWU\Source4120".
		/// </summary>
		public static string SwuSourcePath
		{
			get
			{
				return string.Format("{0}\\SWU\\Source{1}", GlobalConsts.NmsTempFolderPath, Process.GetCurrentProcess().Id);
			}
		}

		public static string SwuDestinationPath
		{
			get
			{
				return string.Format("{0}\\SWU\\Target{1}\\", GlobalConsts.NmsTempFolderPath, Process.GetCurrentProcess().Id);
			}
		}

		/// <summary>
		/// Set by callers; RenameHighLinkDirectory reads it to decide whether a 2000 site is
		/// converted to the 5000 layout.
		/// </summary>
		public static bool Is2kTo5k
		{
			get;
			set;
		}

		static CSWUHandler()
		{
		}

		/// <summary>
		/// Creates the dictionary and a 30000 ms timer without starting it. System.Timers.Timer
		/// repeats by default, so the handler runs on every interval until stopped.
		/// </summary>
		private static void InitTimer()
		{
			m_IPAddressesSecurityTimes = new Dictionary<string, DateTime>();
			m_timerSecurity = new System.Timers.Timer(30000);
			m_timerSecurity.Elapsed += new ElapsedEventHandler(TimerSecurity_Elapsed);
		}

		/// <summary>
		/// Copies the keys under the lock, then checks each key's age under the lock again, and
		/// pings only after the lock is released so a slow ping never blocks callers adding or
		/// removing IPs. Example: an IP registered at 10:00:00 is first found over 9 minutes old on
		/// a tick at about 10:09:10, pinged, and its time reset.
		/// </summary>
		private static void TimerSecurity_Elapsed(object sender, ElapsedEventArgs e)
		{
			DateTime registeredTime;
			try
			{
				List<string> dueIpAddresses = new List<string>();
				string[] ipAddresses = null;
				lock (CSWUHandler.m_IPAddressesSecurityTimes)
				{
					ipAddresses = new string[CSWUHandler.m_IPAddressesSecurityTimes.Count];
					CSWUHandler.m_IPAddressesSecurityTimes.Keys.CopyTo(ipAddresses, 0);
				}
				for (int i = 0; i < ipAddresses.Length; i++)
				{
					string ipAddress = ipAddresses[i];
					// The stored time is read under the lock. An entry removed meanwhile just
					// fails TryGetValue and is skipped.
					lock (CSWUHandler.m_IPAddressesSecurityTimes)
					{
						// TryGetValue skips keys removed since the snapshot; only entries more
						// than 9 minutes old are collected.
						if (!string.IsNullOrEmpty(ipAddress) && CSWUHandler.m_IPAddressesSecurityTimes.TryGetValue(ipAddress, out registeredTime) && (DateTime.Now - registeredTime).TotalMinutes > 9)
						{
							dueIpAddresses.Add(ipAddress);
						}
					}
				}
				foreach (string ipAddress in dueIpAddresses)
				{
					// A failed ping leaves the stored time as it was, so the IP is tried again on
					// the next tick.
					if (string.IsNullOrEmpty(ipAddress) || !CSWUHandler.RunOpenSecurity(ipAddress))
					{
						continue;
					}
					lock (CSWUHandler.m_IPAddressesSecurityTimes)
					{
						// The key is checked again because it may have been removed while the ping
						// ran; its time is only refreshed, never added back.
						if (CSWUHandler.m_IPAddressesSecurityTimes.ContainsKey(ipAddress))
						{
							CSWUHandler.m_IPAddressesSecurityTimes[ipAddress] = DateTime.Now;
						}
					}
				}
			}
			catch (Exception exception)
			{
				// Errors are logged and swallowed; the timer keeps firing.
				ErrorLogger.addToLog(exception.StackTrace, exception.Message);
			}
		}

		/// <summary>
		/// Creates the timer and dictionary on the first call only; later calls just make sure it
		/// is running.
		/// </summary>
		public static void StartSecurityTimer()
		{
			if (CSWUHandler.m_timerSecurity == null)
			{
				CSWUHandler.InitTimer();
			}
			if (!CSWUHandler.m_timerSecurity.Enabled)
			{
				CSWUHandler.m_timerSecurity.Start();
			}
		}

		/// <summary>
		/// Does nothing if the timer was never created. Otherwise it stops the timer and forgets
		/// every registered IP.
		/// </summary>
		public static void StopSecurityTimer()
		{
			if (CSWUHandler.m_timerSecurity == null)
			{
				return;
			}
			CSWUHandler.m_timerSecurity.Stop();
			lock (CSWUHandler.m_IPAddressesSecurityTimes)
			{
				CSWUHandler.m_IPAddressesSecurityTimes.Clear();
			}
		}

		/// <summary>
		/// Pings once right away, ignoring the result, then registers the IP with the current time.
		/// An IP already registered keeps its original time. Throws if StartSecurityTimer has never
		/// run, since the lock target is still null.
		/// </summary>
		public static void AddIPForSecurityRelease(string p_ipAddress)
		{
			CSWUHandler.RunOpenSecurity(p_ipAddress);
			lock (CSWUHandler.m_IPAddressesSecurityTimes)
			{
				if (!CSWUHandler.m_IPAddressesSecurityTimes.ContainsKey(p_ipAddress))
				{
					CSWUHandler.m_IPAddressesSecurityTimes.Add(p_ipAddress, DateTime.Now);
				}
			}
		}

		/// <summary>
		/// Unregisters the IP so the timer stops pinging it; an unknown IP is ignored.
		/// </summary>
		public static void RemoveIPFromSecurityRelease(string p_ipAddress)
		{
			lock (CSWUHandler.m_IPAddressesSecurityTimes)
			{
				if (CSWUHandler.m_IPAddressesSecurityTimes.ContainsKey(p_ipAddress))
				{
					CSWUHandler.m_IPAddressesSecurityTimes.Remove(p_ipAddress);
				}
			}
		}

		/// <summary>
		/// Mirrors the unit's files into "&lt;target&gt;&lt;ip&gt;\SWU_xx\flashDisk\HighLink" and
		/// writes swu.xml at the top of "SWU_xx". Required files are the main binary, cfg.ini,
		/// MibLnk.txt, device.ini and defaults.ini; a missing one makes the result false but
		/// downloading goes on. IduComp, idu.arj, IduComp880, WIComp, WICompOEM and ComboBands.ini
		/// are copied only when present. Any exception also gives false.
		/// </summary>
		private static bool DownloadFilesFromTarget(IBackUpParameters backUpParameters)
		{
			string remoteFile = "/flashDisk/HighLink/Bin/vxComp";
			string sourceType = CSWUHandler.GetSourceType(backUpParameters.ProjectType);
			bool allRequiredFilesFound = true;
			string localPath = string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, sourceType);
			if (!Directory.Exists(localPath))
			{
				Directory.CreateDirectory(localPath);
			}
			// Each "/" becomes two backslash characters, so "/flashDisk/HighLink" turns into
			// "\\flashDisk\\HighLink" appended to the SWU_xx folder; the relative paths below are
			// converted the same way.
			localPath = string.Concat(localPath, "/flashDisk/HighLink".Replace("/", "\\\\"));
			try
			{
				// Builds the local subfolders before any download writes into them.
				CSWUHandler.CreateBackupDirectories(backUpParameters.IpAddress, localPath);
				// Keeps the unit pinged by the timer for as long as the transfer runs; the IP is
				// removed again after the last download or in the catch block.
				CSWUHandler.AddIPForSecurityRelease(backUpParameters.IpAddress);
				using (FtpClientExt ftpClientExt = new FtpClientExt())
				{
					ftpClientExt.Host = backUpParameters.IpAddress;
					ftpClientExt.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
					// The main binary is probed in a fixed order: vxComp, oduComp, oduCompPQ2,
					// oduCompPQ2L, uOduCompPQ2L, oduCompP10. The first name found on the device is
					// the one downloaded. Each later check repeats harmlessly once a file was
					// found, because remoteFile no longer changes.
					remoteFile = "/flashDisk/HighLink/Bin/vxComp";
					// localRequiredFile is reused below for cfg.ini and MibLnk.txt, the other
					// required files.
					string localRequiredFile = string.Concat(localPath, "/Bin/vxComp".Replace("/", "\\\\"));
					if (!ftpClientExt.FileExists(remoteFile))
					{
						remoteFile = "/flashDisk/HighLink/Bin/oduComp";
						localRequiredFile = string.Concat(localPath, "/Bin/oduComp".Replace("/", "\\\\"));
					}
					if (!ftpClientExt.FileExists(remoteFile))
					{
						remoteFile = "/flashDisk/HighLink/Bin/oduCompPQ2";
						localRequiredFile = string.Concat(localPath, "/Bin/oduCompPQ2".Replace("/", "\\\\"));
					}
					if (!ftpClientExt.FileExists(remoteFile))
					{
						remoteFile = "/flashDisk/HighLink/Bin/oduCompPQ2L";
						localRequiredFile = string.Concat(localPath, "/Bin/oduCompPQ2L".Replace("/", "\\\\"));
					}
					if (!ftpClientExt.FileExists(remoteFile))
					{
						remoteFile = "/flashDisk/HighLink/Bin/uOduCompPQ2L";
						localRequiredFile = string.Concat(localPath, "/Bin/uOduCompPQ2L".Replace("/", "\\\\"));
					}
					if (!ftpClientExt.FileExists(remoteFile))
					{
						remoteFile = "/flashDisk/HighLink/Bin/oduCompP10";
						localRequiredFile = string.Concat(localPath, "/Bin/oduCompP10".Replace("/", "\\\\"));
					}
					// If none of the six candidates exists, the main binary counts as missing, but
					// the remaining files are still fetched.
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localRequiredFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					else
					{
						allRequiredFilesFound = false;
					}
					remoteFile = "/flashDisk/HighLink/Bin/IduComp";
					string localFile = string.Concat(localPath, "/Bin/IduComp".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					remoteFile = "/flashDisk/HighLink/Bin/idu.arj";
					localFile = string.Concat(localPath, "/Bin/idu.arj".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					remoteFile = "/flashDisk/HighLink/Bin/IduComp880";
					localFile = string.Concat(localPath, "/Bin/IduComp880".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					// cfg.ini and MibLnk.txt are required: each one missing clears
					// allRequiredFilesFound.
					remoteFile = "/flashDisk/HighLink/CFG/cfg.ini";
					localRequiredFile = string.Concat(localPath, "/CFG/cfg.ini".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localRequiredFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					else
					{
						allRequiredFilesFound = false;
					}
					remoteFile = "/flashDisk/HighLink/MNG/MibLnk.txt";
					localRequiredFile = string.Concat(localPath, "/MNG/MibLnk.txt".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localRequiredFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					else
					{
						allRequiredFilesFound = false;
					}
					remoteFile = "/flashDisk/HighLink/MNG/WIComp";
					localFile = string.Concat(localPath, "/MNG/WIComp".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					remoteFile = "/flashDisk/HighLink/MNG/WICompOEM";
					localFile = string.Concat(localPath, "/MNG/WICompOEM".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					// device.ini is required as well; its copy into SWUpgrade follows below.
					remoteFile = "/flashDisk/HighLink/Config/Odu/device.ini";
					localFile = string.Concat(localPath, "/Config/Odu/device.ini".Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					else
					{
						allRequiredFilesFound = false;
					}
					// When an SWUpgrade folder already exists for this IP, the downloaded ini is
					// also copied there. An existing copy is overwritten, and nothing is copied
					// when the ini was not obtained.
					if (Directory.Exists(string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, "\\SWUpgrade")) && File.Exists(localFile))
					{
						File.Copy(localFile, string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, "\\SWUpgrade\\device.ini"), true);
					}
					remoteFile = "/flashDisk/HighLink/Config/Defaults/defaults.ini";
					localFile = string.Concat(localPath, CSWUHandler.SWU_ODU_DEFAULTS_INI_PATH.Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
					}
					else
					{
						allRequiredFilesFound = false;
					}
					// Same copy rule for defaults.ini as for device.ini above.
					if (Directory.Exists(string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, "\\SWUpgrade")) && File.Exists(localFile))
					{
						File.Copy(localFile, string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, "\\SWUpgrade\\defaults.ini"), true);
					}
					// ComboBands.ini is optional. It is copied into SWUpgrade only when it was
					// downloaded, so no File.Exists check is needed here.
					remoteFile = "/flashDisk/HighLink/Config/Defaults/ComboBands.ini";
					localFile = string.Concat(localPath, CSWUHandler.SWU_ODU_COMBOBANDS_INI_PATH.Replace("/", "\\\\"));
					if (ftpClientExt.FileExists(remoteFile))
					{
						ftpClientExt.Download(remoteFile, localFile);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
						if (Directory.Exists(string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, "\\SWUpgrade")))
						{
							File.Copy(localFile, string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, "\\SWUpgrade\\ComboBands.ini"), true);
						}
					}
					// All FTP work is finished here, so the unit no longer needs to be pinged.
					CSWUHandler.RemoveIPFromSecurityRelease(backUpParameters.IpAddress);
					localPath = string.Concat(string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, sourceType), "\\swu.xml");
					// swu.xml records whether every required file was found, and is written even
					// when some were missing.
					RestoreValidationService.ConstructXml(backUpParameters, localPath, allRequiredFilesFound);
					// The unit's configuration features, when read, go beside it (the package's ConfigurationData.bckp).
					if (!string.IsNullOrEmpty(backUpParameters.BackupConfigurationXml))
					{
						File.WriteAllText(string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, sourceType, CSWUHandler.SWU_PACKAGE_BACKUP_NAME), backUpParameters.BackupConfigurationXml);
					}
				}
			}
			catch (Exception exception)
			{
				// Files already downloaded stay in the local tree; only the result changes to
				// false.
				ErrorLogger.addToLog(exception.StackTrace, exception.Message);
				CSWUHandler.RemoveIPFromSecurityRelease(backUpParameters.IpAddress);
				IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} download failed. \n msg {1}, \n trace: {2}", backUpParameters.IpAddress, exception.Message, exception.StackTrace);
				allRequiredFilesFound = false;
			}
			return allRequiredFilesFound;
		}

		/// <summary>
		/// Creates the root and its Bin, CFG, Config, MNG, Config\Defaults and Config\Odu
		/// subfolders, but only when the root is missing; an existing root is left as it is.
		/// </summary>
		private static void CreateBackupDirectories(string l_ipAddress, string l_fileSystemRootFolder)
		{
			if (!Directory.Exists(l_fileSystemRootFolder))
			{
				Directory.CreateDirectory(l_fileSystemRootFolder);
				Directory.CreateDirectory(string.Concat(l_fileSystemRootFolder, "\\Bin"));
				Directory.CreateDirectory(string.Concat(l_fileSystemRootFolder, "\\CFG"));
				Directory.CreateDirectory(string.Concat(l_fileSystemRootFolder, "\\Config"));
				Directory.CreateDirectory(string.Concat(l_fileSystemRootFolder, "\\MNG"));
				Directory.CreateDirectory(string.Concat(l_fileSystemRootFolder, "\\Config\\Defaults"));
				Directory.CreateDirectory(string.Concat(l_fileSystemRootFolder, "\\Config\\Odu"));
			}
		}

		/// <summary>
		/// Sends one ICMP echo with a 50 ms timeout and a fixed ASCII payload. Ping.Send reports a
		/// timeout or unreachable host through the reply status rather than an exception, so true
		/// only means the request could be sent; false comes from exceptions such as an invalid
		/// host name.
		/// </summary>
		public static bool RunOpenSecurity(string ipAddress)
		{
			bool pinged;
			try
			{
				(new Ping()).Send(ipAddress, 50, Encoding.ASCII.GetBytes("abcdefghijklmnopqrstuwvabcdefghi"));
				pinged = true;
			}
			catch (Exception exception)
			{
				ErrorLogger.addToLog(exception.StackTrace, exception.Message);
				pinged = false;
			}
			return pinged;
		}

		/// <summary>
		/// Refreshes device.ini, defaults.ini and ComboBands.ini in
		/// "&lt;target&gt;&lt;ip&gt;\SWUpgrade\", a folder this method does not create. If the ping
		/// call throws, it returns false without opening FTP. device.ini and ComboBands.ini are
		/// optional; any exception, including a missing defaults.ini, gives false.
		/// </summary>
		public static bool DownloadConfigurationFiles(string p_ipAddress)
		{
			string remoteFile;
			string localDeviceIni = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\SWUpgrade\\device.ini");
			string localDefaultsIni = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\SWUpgrade\\defaults.ini");
			string localComboBandsIni = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\SWUpgrade\\ComboBands.ini");
			bool downloaded;
			try
			{
				if (!CSWUHandler.RunOpenSecurity(p_ipAddress))
				{
					downloaded = false;
				}
				else
				{
					using (FtpClientExt ftpClientExt = new FtpClientExt())
					{
						ftpClientExt.Host = p_ipAddress;
						ftpClientExt.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
						remoteFile = "/flashDisk/HighLink/Config/Odu/device.ini";
						if (ftpClientExt.FileExists(remoteFile))
						{
							ftpClientExt.Download(remoteFile, localDeviceIni);
							IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
						}
						// defaults.ini is required (as in a backup): a unit without it fails here.
						remoteFile = "/flashDisk/HighLink/Config/Defaults/defaults.ini";
						ftpClientExt.Download(remoteFile, localDefaultsIni);
						IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
						remoteFile = "/flashDisk/HighLink/Config/Defaults/ComboBands.ini";
						if (ftpClientExt.FileExists(remoteFile))
						{
							ftpClientExt.Download(remoteFile, localComboBandsIni);
							IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} downloading file. {1}", ftpClientExt.Host, remoteFile);
						}
					}
					downloaded = true;
				}
			}
			catch (Exception exception)
			{
				ErrorLogger.addToLog(exception.StackTrace, exception.Message);
				IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} download failed. \n msg {1}, \n trace: {2}", p_ipAddress, exception.Message, exception.StackTrace);
				downloaded = false;
			}
			return downloaded;
		}

		/// <summary>
		/// Picks the SiteForSWU subclass from project type, CPU ID and whether IduComp880 exists
		/// under the given root. It also changes siteData in place, mapping ConnectionType "1" to
		/// direct and "2" to air and leaving other values as they are. It returns null for a CPU
		/// value with no case under RENRELOR2000 or RENRELOR1000, and for a GSS site whose CPU is
		/// not PQ2.
		/// </summary>
		internal static SiteForSWU CreateNewSiteObject(SiteDataSwu siteData, IPEndPoint p_ipEndPoint, string p_writeCommunity, string p_fileSystemRootFolder)
		{
			string writeCommunity = p_writeCommunity;
			// Example: "private-remote" becomes "private".
			if (writeCommunity.EndsWith("-remote"))
			{
				writeCommunity = writeCommunity.Substring(0, writeCommunity.Length - "-remote".Length);
			}
			if (siteData.ConnectionType == "1")
			{
				siteData.ConnectionType = GlobalConsts.DIRECT_CONNECTION;
			}
			else if (siteData.ConnectionType == "2")
			{
				siteData.ConnectionType = GlobalConsts.AIR_CONNECTION;
			}
			SiteForSWU siteForSWU = null;
			// A local IduComp880 selects the IDU880 variant for the CPU types that offer both.
			string iduComp880Path = string.Concat(p_fileSystemRootFolder, "/Bin/IduComp880".Replace("/", "\\\\"));
			bool hasIduComp880 = File.Exists(iduComp880Path);
			switch (siteData.ProjectType)
			{
				case GlobalConsts.eProjectType.RENRELOR2000:
				{
					switch (siteData.CPUId)
					{
						case GlobalConsts.eCPUId.IXP:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU2000IXPIDU880(siteData) : new SiteForSWU2000IXP(siteData));
							break;
						}
						case GlobalConsts.eCPUId.PQ2:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU2000PQ2IDU880(siteData) : new SiteForSWU2000PQ2(siteData));
							break;
						}
						case GlobalConsts.eCPUId.PQ3:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU2000PQ3IDU880(siteData) : new SiteForSWU2000PQ3(siteData));
							break;
						}

                        // PQ2L, PQ2UL and P1010 always get the 880 variant, whatever hasIduComp880
                        // says.
                        case GlobalConsts.eCPUId.PQ2L:
                        {
                            siteForSWU = new SiteForSWU2000PQ2LowIDU880(siteData);
                            break;
                        }
                        case GlobalConsts.eCPUId.PQ2UL:
                        {
                            siteForSWU = new SiteForSWU2000PQ2ULowIDU880(siteData);
                            break;
                        }
					    case GlobalConsts.eCPUId.P1010:
					    {
					        siteForSWU = new SiteForSWU2000P1010IDU880(siteData);
					        break;
					    }
                        case GlobalConsts.eCPUId.None:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU2000NoneIDU880(siteData) : new SiteForSWU2000None(siteData));
							break;
						}
					}
					break;
				}
				case GlobalConsts.eProjectType.RENRELOR1000:
				{
					switch (siteData.CPUId)
					{
						case GlobalConsts.eCPUId.IXP:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU1000IXPIDU880(siteData) : new SiteForSWU1000IXP(siteData));
							break;
						}
						case GlobalConsts.eCPUId.PQ2:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU1000PQ2IDU880(siteData) : new SiteForSWU1000PQ2(siteData));
							break;
						}
						case GlobalConsts.eCPUId.None:
						{
							siteForSWU = (hasIduComp880 ? new SiteForSWU1000NoneIDU880(siteData) : new SiteForSWU1000None(siteData));
							break;
						}
					}
					break;
				}
				// Only PQ2 is handled for GSS; any other CPU leaves siteForSWU null, which
				// RestoreFilesToTarget reports as invalid device data.
				case GlobalConsts.eProjectType.RADWINGSS:
				{
					if (siteData.CPUId == GlobalConsts.eCPUId.PQ2)
					{
						siteForSWU = new SiteForSWUGSSPQ2(siteData);
					}
					break;
				}

				// These four project types share the 5000 classes; a CPU with no case of its own
				// falls to the plain SiteForSWU5000.
				case GlobalConsts.eProjectType.RENRELOR5000BS:
				case GlobalConsts.eProjectType.RENRELOR5000SS:
				case GlobalConsts.eProjectType.Hsu:
				case GlobalConsts.eProjectType.BANDIT:
				{
					switch (siteData.CPUId)
					{
						case GlobalConsts.eCPUId.PQ2:
						{
							siteForSWU = new SiteForSWU5000PQ2(siteData);
							break;
						}

                        case GlobalConsts.eCPUId.PQ2L:
                        {
                            siteForSWU = new SiteForSwu5000Pq2L(siteData);
                            break;
                        }
                        case GlobalConsts.eCPUId.PQ2UL:
                        {
                            siteForSWU = new SiteForSwu5000UPq2L(siteData);
                            break;
                        }
					    case GlobalConsts.eCPUId.P1010:
					    {
					        siteForSWU = new SiteForSwu5000P1010(siteData);
					        break;
					    }
						default:
						{
							siteForSWU = new SiteForSWU5000(siteData);
							break;
						}
					}
					break;
				}
				default:
				{
					siteForSWU = new SiteForSWU(siteData);
					break;
				}
			}
			return siteForSWU;
		}

		/// <summary>
		/// When the CPU is still None, infers it from the first main binary found in the extracted
		/// package: oduComp means PQ3, then vxComp IXP, oduCompPQ2 PQ2, oduCompPQ2L PQ2L,
		/// uOduCompPQ2L PQ2UL, oduCompP10 P1010. It writes into the SiteData shared with the passed
		/// object, so that object sees the new CPU too. If no binary matches, the CPU stays None
		/// and a None variant is built.
		/// </summary>
		internal static SiteForSWU InitSiteObject(SiteForSWU siteForSwu, string p_fileSystemRootFolder)
		{
			SiteForSWU siteForSWU = null;
			SiteDataSwu siteData = siteForSwu.SiteData;
			if (siteData.CPUId == GlobalConsts.eCPUId.None)
			{
				string oduCompPath = string.Concat(p_fileSystemRootFolder, "/Bin/oduComp".Replace("/", "\\\\"));
				string vxCompPath = string.Concat(p_fileSystemRootFolder, "/Bin/vxComp".Replace("/", "\\\\"));
				string oduCompPQ2Path = string.Concat(p_fileSystemRootFolder, "/Bin/oduCompPQ2".Replace("/", "\\\\"));
				string oduCompPQ2LPath = string.Concat(p_fileSystemRootFolder, "/Bin/oduCompPQ2L".Replace("/", "\\\\"));
				string uOduCompPQ2LPath = string.Concat(p_fileSystemRootFolder, "/Bin/uOduCompPQ2L".Replace("/", "\\\\"));
			    string oduCompP10Path = string.Concat(p_fileSystemRootFolder, "/Bin/oduCompP10".Replace("/", "\\\\"));
				if (File.Exists(oduCompPath))
				{
					siteData.CPUId = GlobalConsts.eCPUId.PQ3;
				}
				else if (File.Exists(vxCompPath))
				{
					siteData.CPUId = GlobalConsts.eCPUId.IXP;
				}
				else if (File.Exists(oduCompPQ2Path))
				{
					siteData.CPUId = GlobalConsts.eCPUId.PQ2;
				}
                else if (File.Exists(oduCompPQ2LPath))
                {
                    siteData.CPUId = GlobalConsts.eCPUId.PQ2L;
                }
                else if (File.Exists(uOduCompPQ2LPath))
                {
                    siteData.CPUId = GlobalConsts.eCPUId.PQ2UL;
                }
			    else if (File.Exists(oduCompP10Path))
			    {
			        siteData.CPUId = GlobalConsts.eCPUId.P1010;
			    }
			}
			siteForSWU = CSWUHandler.CreateNewSiteObject(siteData, GlobalMethods.GetIPEndPointFromString(siteForSwu.SiteData.IPAddress), siteForSwu.SiteData.WriteCommunity, p_fileSystemRootFolder);
			return siteForSWU;
		}

		/// <summary>
		/// Clears the previous run's marker files so stale results are not read, starts su.bat,
		/// then polls once a second until finish.txt or error.txt appears; the wait has no time
		/// limit. It returns an empty string on success and otherwise the script's message or the
		/// generation-failed text. p_copyDelete gets the copyDelete.txt path when the script wrote
		/// one.
		/// </summary>
		public static string GenerateNewFiles(string p_ipAddress, string p_CPUId, bool p_CPUIdSupported, out string p_copyDelete)
		{
			p_copyDelete = string.Empty;
			try
			{
				string resultText = string.Empty;
				string errorFile = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\error.txt");
				string finishFile = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\finish.txt");
				string warningFile = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\warning.txt");
				string copyDeleteFile = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\copyDelete.txt");
				
				if (File.Exists(errorFile))
				{
					File.Delete(errorFile);
				}
				if (File.Exists(finishFile))
				{
					File.Delete(finishFile);
				}
				if (File.Exists(warningFile))
				{
					File.Delete(warningFile);
				}
				if (File.Exists(string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\internalLog.log")))
				{
					File.Delete(string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\internalLog.log"));
				}
				if (File.Exists(copyDeleteFile))
				{
					File.Delete(copyDeleteFile);
				}
				// With p_CPUIdSupported the CPU ID is passed to the script as an extra argument.
				bool scriptStarted = (p_CPUIdSupported ? CSWUHandler.RunPerlScript(p_ipAddress, p_CPUId) : CSWUHandler.RunPerlScript(p_ipAddress));
				if (!scriptStarted)
				{
					return GlobalResource.ERROR_3007_GenerationFilesFailed;
				}
				// Leaves the loop as soon as finish.txt appears, or reads error.txt and breaks
				// when that shows up first.
				while (!File.Exists(finishFile))
				{
					if (!File.Exists(errorFile))
					{
						Thread.Sleep(1000);
					}
					else
					{
						resultText = File.ReadAllText(errorFile);
						break;
					}
				}
				if (File.Exists(finishFile))
				{
					resultText = File.ReadAllText(finishFile);
				}
				// error.txt is read last, so its text wins when both markers exist.
				if (File.Exists(errorFile))
				{
					resultText = File.ReadAllText(errorFile);
				}
				// Success needs the marker text to begin with "OK". Example: "OK\r\n" passes and
				// the method returns "", while "Bad band\r\n" is returned to the caller as is.
				if (!resultText.StartsWith("OK"))
				{
					return resultText;
				}
				resultText = string.Empty;
				if (File.Exists(warningFile))
				{
					resultText = File.ReadAllText(warningFile);
				}
				if (File.Exists(copyDeleteFile))
				{
					p_copyDelete = copyDeleteFile;
				}
				return string.Empty;
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return GlobalResource.ERROR_3007_GenerationFilesFailed;
			}
		}

		/// <summary>
		/// Recursively copies every file and subfolder, overwriting files already at the
		/// destination. Each level has its own try block, so a failure inside a subfolder is logged
		/// and stops only that subfolder's copy while the parent goes on with its remaining
		/// entries.
		/// </summary>
		public static void CopyDirectory(string p_srcDir, string p_destDir)
		{
			try
			{
				// Ensures a trailing separator so entry names can be appended. An empty p_destDir
				// fails at this index and is only logged.
				if (p_destDir[p_destDir.Length - 1] != Path.DirectorySeparatorChar)
				{
					p_destDir = string.Concat(p_destDir, Path.DirectorySeparatorChar.ToString());
				}
				if (!Directory.Exists(p_destDir))
				{
					Directory.CreateDirectory(p_destDir);
				}
				string[] fileSystemEntries = Directory.GetFileSystemEntries(p_srcDir);
				for (int i = 0; i < fileSystemEntries.Length; i++)
				{
					string entry = fileSystemEntries[i];
					if (Directory.Exists(entry))
					{
						CSWUHandler.CopyDirectory(entry, string.Concat(p_destDir, Path.GetFileName(entry)));
					}
					else
					{
						File.Copy(entry, string.Concat(p_destDir, Path.GetFileName(entry)), true);
					}
				}
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// For a RENRELOR2000 site being converted with Is2kTo5k, outside remote mode, moves
		/// MibLnk.txt and defaults.ini, under their temporary names, into the CPE tree, plus
		/// device.ini in normal mode and the carrier defaults file if present; it then keeps the
		/// CPE tree as HighLink. A 5000BS package keeps the BTS tree and a 5000SS package the CPE
		/// tree; other project types are left untouched.
		/// </summary>
		internal static void RenameHighLinkDirectory(GlobalConsts.eProjectType p_projectType, SiteForSWU siteToUpgrade)
		{
			string siteFolder = string.Concat(CSWUHandler.SwuDestinationPath, siteToUpgrade.SiteData.IPAddress);
			string flashDiskFolder = string.Concat(siteFolder, "\\SWUpgrade\\FlashDisk\\");
			switch (p_projectType)
			{
				case GlobalConsts.eProjectType.RENRELOR2000:
				{
					if (CSWUHandler.Is2kTo5k && siteToUpgrade.SiteData.ServiceMode != WorkingModes.RemoteMode)
					{
						string cpeFolder = string.Concat(flashDiskFolder, CSWUHandler.HIGHLINK_CPE);
						string btsFolder = string.Concat(flashDiskFolder, CSWUHandler.HIGHLINK_BTS);

						//Config file - always only with preffix
						File.Move(btsFolder + CSWUHandler.SWU_ODU_MIB_LNK_PATH, cpeFolder + CSWUHandler.SWU_ODU_MIB_LNK_PATH_TEMP);
						File.Move(btsFolder + CSWUHandler.SWU_ODU_DEFAULTS_INI_PATH, cpeFolder + CSWUHandler.SWU_ODU_DEFAULTS_INI_PATH_TEMP);

						//MustKeep
						if (siteToUpgrade.SiteData.ServiceMode == WorkingModes.NormalMode)
						{
						    // File.Move without overwrite throws when the destination exists, so
						    // the CPE tree's own device.ini is deleted first.
						    if (File.Exists(string.Concat(cpeFolder, CSWUHandler.SWU_ODU_DEVICE_INI_PATH)))
						    {
						        File.Delete(cpeFolder + CSWUHandler.SWU_ODU_DEVICE_INI_PATH);
						    }
                            File.Move(btsFolder + CSWUHandler.SWU_ODU_DEVICE_INI_PATH, cpeFolder + CSWUHandler.SWU_ODU_DEVICE_INI_PATH);
						}

						var cb4File = btsFolder + CSWUHandler.SWU_ODU_CARRIER_DEFAULTS_INI_PATH;
						if (File.Exists(cb4File))
						{
						    File.Move(cb4File, cpeFolder + CSWUHandler.SWU_ODU_CARRIER_DEAFULTS_INI_PATH_TEMP);
						}

					    // The CPE tree becomes the "HighLink" folder and the BTS tree is deleted,
					    // so the moves above must come first.
					    CSWUHandler.RemoveHbsHighLink(flashDiskFolder);
					}
					break;
				}
				case GlobalConsts.eProjectType.RENRELOR5000BS:
				{
					CSWUHandler.RemoveCpeHighLink(flashDiskFolder);
					break;
				}
				case GlobalConsts.eProjectType.RENRELOR5000SS:
				{
					CSWUHandler.RemoveHbsHighLink(flashDiskFolder);
					break;
				}
			}
		}

		/// <summary>
		/// For the controllers of 013: keeps the CPE tree (isCpe) or the BTS tree of the package copied
		/// to destinationPath as its "HighLink" folder. False when the copy holds neither tree.
		/// </summary>
		public static bool RenameHighLinkDirectory(bool isCpe, string destinationPath)
		{
			try
			{
				string flashDiskFolder = string.Concat(destinationPath, "\\SWUpgrade\\FlashDisk\\");
				if (!Directory.Exists(string.Concat(flashDiskFolder, isCpe ? CSWUHandler.HIGHLINK_CPE : CSWUHandler.HIGHLINK_BTS)))
				{
					// Without the requested tree, success means a HighLink folder is already in
					// place, such as in a package that never had separate trees.
					return Directory.Exists(string.Concat(flashDiskFolder, CSWUHandler.HIGHLINK_DEF));
				}
				if (isCpe)
				{
					CSWUHandler.RemoveHbsHighLink(flashDiskFolder);
				}
				else
				{
					CSWUHandler.RemoveCpeHighLink(flashDiskFolder);
				}
				return true;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}
		}

		private static void RemoveCpeHighLink(string l_currentFilePath)
		{
			// The BTS tree replaces any existing "HighLink" folder, and the CPE tree is discarded.
			if (Directory.Exists(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_BTS)))
			{
				if (Directory.Exists(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_DEF)))
				{
					Directory.Delete(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_DEF), true);
				}
				Directory.Move(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_BTS), string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_DEF));
			}
			// Runs whether or not a BTS tree was found, so the CPE tree is removed in every case.
			if (Directory.Exists(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_CPE)))
			{
				Directory.Delete(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_CPE), true);
			}
		}

		private static void RemoveHbsHighLink(string l_currentFilePath)
		{
			// The CPE tree replaces any existing "HighLink" folder, and the BTS tree is discarded.
			if (Directory.Exists(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_CPE)))
			{
				if (Directory.Exists(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_DEF)))
				{
					Directory.Delete(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_DEF), true);
				}
				Directory.Move(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_CPE), string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_DEF));
			}
			// Runs whether or not a CPE tree was found, so the BTS tree is removed in every case.
			if (Directory.Exists(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_BTS)))
			{
				Directory.Delete(string.Concat(l_currentFilePath, CSWUHandler.HIGHLINK_BTS), true);
			}
		}

		/// <summary>
		/// Reads an XML file shaped as properties/property elements into a name-to-text map,
		/// ignoring any DTD and resolving no external resources. It returns an empty map when no
		/// property exists, and null when the file is missing or malformed or when a name repeats,
		/// because Dictionary.Add throws on a duplicate key.
		/// </summary>
		public static Dictionary<string, string> GetDictOfAllSettings(string p_filePath)
		{
			Dictionary<string, string> settings;
			try
			{
				XmlReaderSettings xmlReaderSettings = new XmlReaderSettings
				{
					DtdProcessing = DtdProcessing.Ignore,
					XmlResolver = null
				};
				using (XmlReader xmlReader = XmlReader.Create(p_filePath, xmlReaderSettings))
				{
					XPathNavigator navigator = (new XPathDocument(xmlReader)).CreateNavigator();
					XPathNodeIterator xPathNodeIterator = navigator.Select("properties/property");
					Dictionary<string, string> properties = new Dictionary<string, string>(7);
					foreach (XPathNavigator xPathNavigator in xPathNodeIterator)
					{
						// A property without a name attribute is stored under the empty string.
						properties.Add(xPathNavigator.GetAttribute("name", string.Empty), xPathNavigator.Value);
					}
					settings = properties;
				}
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				settings = null;
			}
			return settings;
		}

		public static bool RunPerlScript(string p_ipAddress, string p_CPUId)
		{
			bool started;
			// Refuses addresses containing shell special characters before they reach the command
			// line.
			if (!string.IsNullOrEmpty(p_ipAddress) && p_ipAddress.IndexOfAny(CSWUHandler.m_shellSpecialChars) >= 0)
			{
				return false;
			}
			try
			{
				Process process = new Process();
				process.StartInfo.FileName = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\su.bat");
				process.StartInfo.Arguments = string.Concat(new string[] { " \"", CSWUHandler.SwuDestinationPath, p_ipAddress, "\\\" ", p_ipAddress, " ", GlobalConsts.WmuxOEMName, " ", p_CPUId, " " });
				process.StartInfo.UseShellExecute = true;
				process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
				process.StartInfo.CreateNoWindow = true;
				process.Start();
				started = true;
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				started = false;
			}
			return started;
		}

		/// <summary>
		/// Same as the overload above but passes no CPU ID, so the script gets only the folder, IP
		/// and OEM name.
		/// </summary>
		public static bool RunPerlScript(string p_ipAddress)
		{
			bool started;
			if (!string.IsNullOrEmpty(p_ipAddress) && p_ipAddress.IndexOfAny(CSWUHandler.m_shellSpecialChars) >= 0)
			{
				return false;
			}
			try
			{
				Process process = new Process();
				process.StartInfo.FileName = string.Concat(CSWUHandler.SwuDestinationPath, p_ipAddress, "\\su.bat");
				process.StartInfo.Arguments = string.Concat(new string[] { " \"", CSWUHandler.SwuDestinationPath, p_ipAddress, "\\\" ", p_ipAddress, " ", GlobalConsts.WmuxOEMName, " " });
				process.StartInfo.UseShellExecute = true;
				process.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
				process.StartInfo.CreateNoWindow = true;
				process.Start();
				started = true;
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				started = false;
			}
			return started;
		}

		/// <summary>
		/// Works on a copy in "&lt;temp&gt;\SWU\" so the caller's file is never changed, then
		/// decrypts and extracts the copy into SwuSourcePath. A failed extraction leaves the copy
		/// in place.
		/// </summary>
		public static bool OpenSWUPacket(string p_filePath)
		{
			if (!File.Exists(p_filePath))
			{
				return false;
			}
			if (!Directory.Exists(GlobalConsts.NmsTempFolderPath + "\\SWU\\"))
			{
				Directory.CreateDirectory(GlobalConsts.NmsTempFolderPath + "\\SWU\\");
			}
			string packageCopy = GlobalConsts.NmsTempFolderPath + "\\SWU\\" + Path.GetFileName(p_filePath);
			File.Copy(p_filePath, packageCopy, true);
			// The copied package is deleted only on a successful extraction. The method returns
			// whether extraction succeeded.
			bool extracted = CSWUHandler.ExtractSWUDir(packageCopy, CSWUHandler.SwuSourcePath);
			if (extracted && File.Exists(packageCopy))
			{
				File.Delete(packageCopy);
			}
			return extracted;
		}

		/// <summary>
		/// Derives the zip name by replacing the extension text, e.g. "pkg.swu" or "pkg.backup"
		/// becomes "pkg.zip", decrypts into it with the package key, and unpacks it. The
		/// intermediate zip is deleted only when unpacking succeeds.
		/// </summary>
		private static bool ExtractSWUDir(string p_encryptedFileSWU, string p_destinationDir)
		{
			if (!File.Exists(p_encryptedFileSWU))
			{
				return false;
			}
			string zipFile = p_encryptedFileSWU.Replace(".swu", ".zip").Replace(".backup", ".zip");
			CAESCryptoNEW.DecryptFile(p_encryptedFileSWU, zipFile, SwuPackageKey);
			if (!CSWUHandler.UnPackageSWU(zipFile, p_destinationDir))
			{
				return false;
			}
			File.Delete(zipFile);
			return true;
		}

		public static bool PackageSWU(string p_swuDir, string p_zipFileName)
		{
			if (p_swuDir.Equals("") || p_zipFileName.Equals(""))
			{
				return false;
			}
			if (!Directory.Exists(p_swuDir))
			{
				Console.WriteLine("Cannot find directory '{0}'", p_swuDir);
				return false;
			}
			try
			{
				string[] files = Directory.GetFiles(p_swuDir, "*", System.IO.SearchOption.AllDirectories);
				using (ZipOutputStream zipOutputStream = new ZipOutputStream(File.Create(p_zipFileName)))
				{
					zipOutputStream.SetLevel(9);
					byte[] buffer = new byte[4096];
					string entryName = "";
					int prefixIndex = -1;
					for (int i = 0; i < files.Length; i++)
					{
						string file = files[i];
						entryName = file;
						prefixIndex = file.IndexOf("\\SWU_2k", StringComparison.Ordinal);
						// A marker must come after the first character; a path with no marker
						// keeps its full name as the entry name.
						if (prefixIndex > 0)
						{
							entryName = string.Concat(".", file.Substring(prefixIndex, file.Length - prefixIndex));
						}
						else
						{
							prefixIndex = file.IndexOf("\\SWU_1k", StringComparison.Ordinal);
							if (prefixIndex > 0)
							{
								entryName = string.Concat(".", file.Substring(prefixIndex, file.Length - prefixIndex));
							}
							else
							{
								prefixIndex = file.IndexOf("\\SWU_gs", StringComparison.Ordinal);
								if (prefixIndex > 0)
								{
									entryName = string.Concat(".", file.Substring(prefixIndex, file.Length - prefixIndex));
								}
								else
								{
									prefixIndex = file.IndexOf("\\SWU_5k", StringComparison.Ordinal);
									if (prefixIndex > 0)
									{
										entryName = string.Concat(".", file.Substring(prefixIndex, file.Length - prefixIndex));
									}
								}
							}
						}
						ZipEntry zipEntry = new ZipEntry(entryName)
						{
							DateTime = DateTime.Now
						};
						zipOutputStream.PutNextEntry(zipEntry);
						using (FileStream fileStream = File.OpenRead(file))
						{
							int bytesRead = 0;
							// Copies the file in 4 KB chunks; the last read returns zero, and the
							// zero-length write before the break adds nothing.
							while (true)
							{
								bytesRead = fileStream.Read(buffer, 0, buffer.Length);
								zipOutputStream.Write(buffer, 0, bytesRead);
								if (bytesRead <= 0)
								{
									break;
								}
							}
						}
					}
					// Finish writes the zip's central directory; without it the archive could not
					// be read back.
					zipOutputStream.Finish();
					zipOutputStream.Close();
				}
				return true;
			}
			catch (Exception exception)
			{
				Console.WriteLine("Exception during processing {0}", exception);
				ErrorLogger.addToLog(exception.StackTrace, exception.Message);
				return false;
			}
		}

		/// <summary>
		/// Streams each zip entry to disk under p_destinationFolder. Returns false for an empty
		/// name, a missing file or any exception, so a failure partway through can leave some
		/// entries already written.
		/// </summary>
		private static bool UnPackageSWU(string p_zipFileName, string p_destinationFolder)
		{
			try
			{
				if (p_zipFileName.Equals(""))
				{
					return false;
				}
				if (!File.Exists(p_zipFileName))
				{
					Console.WriteLine("Cannot find file '{0}'", p_zipFileName);
					return false;
				}
				using (ZipInputStream zipInputStream = new ZipInputStream(File.OpenRead(p_zipFileName)))
				{
					ZipEntry nextEntry;
					while ((nextEntry = zipInputStream.GetNextEntry()) != null)
					{
						// Entry names are rewritten so the package folder prefix ("SWU_2k",
						// "SWU_5k", "SWU_1k" or "SWU_gs") is replaced by the destination folder,
						// and a leading ".\" is stripped. This reverses the "." prefix that
						// PackageSWU adds. Example: ".\SWU_2k\flashDisk\HighLink\CFG\cfg.ini"
						// becomes "<dest>\flashDisk\HighLink\CFG\cfg.ini".
						// SharpZipLib (1.x) stores the names with "/": they are read back with "\\" as written.
						string targetPath = nextEntry.Name.Replace("/", "\\").Replace(".\\", string.Empty).Replace("SWU_2k", p_destinationFolder).Replace("SWU_5k", p_destinationFolder).Replace("SWU_1k", p_destinationFolder).Replace("SWU_gs", p_destinationFolder);
						// Entries whose rewritten path does not resolve inside the destination are
						// logged and skipped, and the rest are still extracted.
						if (!CSWUHandler.IsInsideFolder(targetPath, p_destinationFolder))
						{
							ErrorLogger.addToLog("UnPackageSWU()", string.Concat("Entry outside destination folder skipped: ", nextEntry.Name));
							continue;
						}
						string directoryName = Path.GetDirectoryName(targetPath);
						string fileName = Path.GetFileName(nextEntry.Name);
						if (directoryName.Length > 0)
						{
							Directory.CreateDirectory(directoryName);
						}
						// Directory entries have no file name, so for them only the folder is
						// created.
						if (fileName != string.Empty)
						{
							using (FileStream fileStream = File.Create(targetPath))
							{
								int bytesRead = 2048;
								byte[] buffer = new byte[2048];
								while (true)
								{
									bytesRead = zipInputStream.Read(buffer, 0, buffer.Length);
									if (bytesRead <= 0)
									{
										break;
									}
									fileStream.Write(buffer, 0, bytesRead);
								}
							}
						}
					}
				}
				return true;
			}
			catch (Exception exception)
			{
				Console.WriteLine("Exception during processing {0}", exception);
				ErrorLogger.addToLog(exception.StackTrace, exception.Message);
				return false;
			}
		}

		/// <summary>
		/// Compares full, normalized paths, case-insensitively. The separator appended to the
		/// folder stops a sibling with a longer name from matching. Example: "C:\T\Source12\a" is
		/// not inside "C:\T\Source1", because the prefix checked is "C:\T\Source1\".
		/// </summary>
		private static bool IsInsideFolder(string p_path, string p_folder)
		{
			string folder = Path.GetFullPath(p_folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
			return Path.GetFullPath(p_path).StartsWith(folder, StringComparison.OrdinalIgnoreCase);
		}

		/// <summary>
		/// Returns the package subfolder, with a leading backslash, for a project type. An
		/// unsupported type is logged and gives an empty string, so callers then build paths with
		/// no subfolder at all.
		/// </summary>
		public static string GetSourceType(GlobalConsts.eProjectType p_projectType)
		{
			string sourceType;
			switch (p_projectType)
			{
				case GlobalConsts.eProjectType.RENRELOR2000:
				{
					sourceType = "\\SWU_2k";
					break;
				}
				case GlobalConsts.eProjectType.RENRELOR1000:
				{
					sourceType = "\\SWU_1k";
					break;
				}
				case GlobalConsts.eProjectType.RENRELOR5000BS:
				case GlobalConsts.eProjectType.RENRELOR5000SS:
				case GlobalConsts.eProjectType.Hsu:
				case GlobalConsts.eProjectType.BANDIT:
				{
					sourceType = "\\SWU_5k";
					break;
				}
				case GlobalConsts.eProjectType.RADWINGSS:
				{
					sourceType = "\\SWU_gs";
					break;
				}
				default:
				{
					ErrorLogger.addToLog("ERROR", string.Concat("Not supported Project Type was passed ", p_projectType));
					sourceType = string.Empty;
					break;
				}
			}
			return sourceType;
		}

		/// <summary>
		/// Runs DownloadFilesFromTarget, zips its SWU_xx folder, encrypts the zip into a .backup
		/// file, removes the zip and the folder, then puts the backup in place of
		/// backUpParameters.FilePath. Example: when defaults.ini is missing on the unit, the backup
		/// file is still written but the method returns false. A packaging failure returns false
		/// and leaves the downloaded folder behind.
		/// </summary>
		public static bool BackUpSoftware(IBackUpParameters backUpParameters)
		{
			bool result;
			try
			{
				bool allFilesDownloaded = CSWUHandler.DownloadFilesFromTarget(backUpParameters);
				string sourceType = CSWUHandler.GetSourceType(backUpParameters.ProjectType);
				string backupFolder = string.Concat(CSWUHandler.SwuDestinationPath, backUpParameters.IpAddress, sourceType);
				string zipFile = string.Concat(backupFolder, ".zip");
				string backupFile = zipFile.Replace(".zip", ".backup");
				if (!CSWUHandler.PackageSWU(backupFolder, zipFile))
				{
					result = false;
				}
				else
				{
					CAESCryptoNEW.EncryptFile(zipFile, backupFile, SwuPackageKey);
					File.Delete(zipFile);
					if (Directory.Exists(backupFolder))
					{
						Directory.Delete(backupFolder, true);
					}
					// File.Move fails on an existing destination, so an older backup at FilePath
					// is deleted first.
					if (File.Exists(backUpParameters.FilePath))
					{
						File.Delete(backUpParameters.FilePath);
					}
					File.Move(backupFile, backUpParameters.FilePath);
					result = allFilesDownloaded;
				}
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				result = false;
			}
			return result;
		}

		/// <summary>
		/// Uploads from the extracted package under SwuSourcePath, using the site's file lists. A
		/// full upgrade also handles the backup file, deletions, ODU and IDU binaries and text
		/// files; any upgrade uploads the config files. The remote folders are created first, since
		/// uploads into a missing folder would fail. Returns false on invalid device data, a failed
		/// rename or any exception.
		/// </summary>
		public static bool RestoreFilesToTarget(SiteForSWU p_site, bool p_isFullUpgrade)
		{
			string localRoot = string.Concat(CSWUHandler.SwuSourcePath, "\\flashDisk\\HighLink");
			string remoteFile;
			string localFile;
			bool restored;
			SiteForSWU siteForSWU = null;
			try
			{
				// A site whose CPU was already detected is used as is; otherwise InitSiteObject
				// works out its type from the extracted binaries.
				if (p_site.CPUDetected)
				{
					siteForSWU = p_site;
				}
				else
				{
					siteForSWU = CSWUHandler.InitSiteObject(p_site, localRoot);
				}
				if (siteForSWU == null)
				{
					ErrorLogger.addToLog("Invalid device data.", "RestoreFilesToTarget()", LogLevel.CRITICAL);
					restored = false;
				}
				else
				{
					CSWUHandler.AddIPForSecurityRelease(siteForSWU.SiteData.IPAddress);
					using (FtpClientExt ftpClientExt = new FtpClientExt())
					{
						ftpClientExt.Host = siteForSWU.SiteData.IPAddress;
						ftpClientExt.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
						if (!ftpClientExt.DirectoryExists(CSWUHandler.SWU_ODU_ROOT_FOLDER))
						{
							ftpClientExt.CreateDirectory(CSWUHandler.SWU_ODU_ROOT_FOLDER);
						}
						if (!ftpClientExt.DirectoryExists("/flashDisk/HighLink/Bin"))
						{
							ftpClientExt.CreateDirectory("/flashDisk/HighLink/Bin");
						}
						if (!ftpClientExt.DirectoryExists("/flashDisk/HighLink/CFG"))
						{
							ftpClientExt.CreateDirectory("/flashDisk/HighLink/CFG");
						}
						if (!ftpClientExt.DirectoryExists("/flashDisk/HighLink/MNG"))
						{
							ftpClientExt.CreateDirectory("/flashDisk/HighLink/MNG");
						}
						if (!ftpClientExt.DirectoryExists("/flashDisk/HighLink/Config"))
						{
							ftpClientExt.CreateDirectory("/flashDisk/HighLink/Config");
						}
						if (!ftpClientExt.DirectoryExists("/flashDisk/HighLink/Config/Odu"))
						{
							ftpClientExt.CreateDirectory("/flashDisk/HighLink/Config/Odu");
						}
						if (!ftpClientExt.DirectoryExists("/flashDisk/HighLink/Config/Defaults"))
						{
							ftpClientExt.CreateDirectory("/flashDisk/HighLink/Config/Defaults");
						}
						if (p_isFullUpgrade)
						{
							if (!string.IsNullOrEmpty(siteForSWU.BackupFileName))
							{
								remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, siteForSWU.BackupFileName);
								if (!ftpClientExt.FileExists(string.Concat(remoteFile, CSWUHandler.SWU_ODU_RC_EXT)) && ftpClientExt.FileExists(remoteFile))
								{
									ftpClientExt.Rename(remoteFile, string.Concat(remoteFile, CSWUHandler.SWU_ODU_RC_EXT));
									if (!ftpClientExt.FileExists(string.Concat(remoteFile, CSWUHandler.SWU_ODU_RC_EXT)))
									{
										restored = false;
										return restored;
									}
								}
							}
							// Files listed for deletion that are not on the unit are skipped.
							foreach (string fileToDelete in siteForSWU.FilesToDelete.Values)
							{
								remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, fileToDelete);
								if (!ftpClientExt.FileExists(remoteFile))
								{
									continue;
								}
								ftpClientExt.DeleteFile(remoteFile);
								IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} deleting file. {1}", ftpClientExt.Host, remoteFile);
							}
							// ODU binaries are uploaded without a local existence check, so a
							// missing one ends the restore with false.
							foreach (string oduBinFile in siteForSWU.OduBinFiles.Values)
							{
								remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, oduBinFile);
								localFile = string.Concat(localRoot, oduBinFile.Replace("/", "\\\\"));
								ftpClientExt.Upload(localFile, remoteFile);
								IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", ftpClientExt.Host, localFile);
							}
							// Once the ODU binaries are on the unit, the Rc copy kept during the
							// upload is deleted.
							if (!string.IsNullOrEmpty(siteForSWU.BackupFileName))
							{
								remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, siteForSWU.BackupFileName);
								if (ftpClientExt.FileExists(string.Concat(remoteFile, CSWUHandler.SWU_ODU_RC_EXT)))
								{
									ftpClientExt.DeleteFile(string.Concat(remoteFile, CSWUHandler.SWU_ODU_RC_EXT));
									IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} deleting file. {1}", ftpClientExt.Host, string.Concat(remoteFile, CSWUHandler.SWU_ODU_RC_EXT));
								}
							}
							// IDU binaries and text files absent from the package are skipped,
							// unlike the ODU binaries.
							foreach (string iduBinFile in siteForSWU.IduBinFiles.Values)
							{
								remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, iduBinFile);
								localFile = string.Concat(localRoot, iduBinFile.Replace("/", "\\\\"));
								if (!File.Exists(localFile))
								{
									continue;
								}
								ftpClientExt.Upload(localFile, remoteFile);
								IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", ftpClientExt.Host, localFile);
							}
							siteForSWU.IsWebIntSupported = true;
							foreach (string textFile in siteForSWU.TextFiles.Values)
							{
								remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, textFile);
								localFile = string.Concat(localRoot, textFile.Replace("/", "\\\\"));
								if (!File.Exists(localFile))
								{
									continue;
								}
								ftpClientExt.Upload(localFile, remoteFile);
								IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", ftpClientExt.Host, localFile);
							}
						}
						// Config files are uploaded on every restore, full or not, and without a
						// local existence check.
						foreach (string configFile in siteForSWU.ConfigFiles.Values)
						{
							remoteFile = string.Concat(CSWUHandler.SWU_ODU_ROOT_FOLDER, configFile);
							string localConfigFile = string.Concat(localRoot, configFile.Replace("/", "\\\\"));
							ftpClientExt.Upload(localConfigFile, remoteFile);
							IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} uploading file. {1}", ftpClientExt.Host, localConfigFile);
						}
					}
					// Stops the timer pinging this unit once all uploads are done.
					CSWUHandler.RemoveIPFromSecurityRelease(siteForSWU.SiteData.IPAddress);
					return true;
				}
			}
			catch(Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				CSWUHandler.RemoveIPFromSecurityRelease(p_site.SiteData.IPAddress);
				IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>().AddToLog("{0} upload files failed. \n msg {1}, \n trace: {2}", siteForSWU.SiteData.IPAddress, ex.Message, ex.StackTrace);
				restored = false;
			}
			return restored;
		}
	}
}
