/*
 * Recovers a unit in three calls made in order: GenerateRecoveryFiles writes recovery.ini into the
 * package copy under workingDir, UploadFilesFtp puts that copy's CPU-specific files on the unit,
 * and ResetDeviceViaTelnet reboots it. The first two calls find the package copy through HighLink,
 * so they must get the same workingDir. The upload requires recovery.ini, so it fails unless
 * GenerateRecoveryFiles succeeded first. Each step returns false on failure and logs exceptions
 * instead of throwing them.
 */
using System;
using System.IO;
using System.Net;
using BrireNor.WinForm;
using WmuxCommonCS;
using WmuxDALCommon.Common;
using WmuxDALCommon.SoftwareUpgrade;
using ZalmeRio;
using SiteDataSwu = WmuxCommonCS.SiteDataSwu;

namespace BrireNor.Helpers
{
    /// <summary>
    /// Recovery of a unit whose upgrade failed (013 SwuDeviceRecoveryViewModel): from the copy of the
    /// package in the unit's recovery folder it writes the unit's recovery data (what the discovery
    /// kept: serial number, frequency, sector, channel width, CPU) beside the ODU files, puts the
    /// CPU's ODU image, that file and the configuration files on the unit by FTP, and restarts the
    /// unit over telnet (user and password: app settings swutelnetuser, swutelnetpassword).
    /// </summary>
    public class DeviceRecoveryHelper
    {
        /// <summary>
        /// Serves as both the local path under HighLink (slashes turned to backslashes) and the
        /// remote path under SWU_ODU_ROOT_FOLDER.
        /// </summary>
        private const string RecoveryFile = "/Config/Odu/recovery.ini";

        public bool GenerateRecoveryFiles(RecoveryDataItem recoveryData, string workingDir, out string recoveryMessage)
        {
            recoveryMessage = string.Empty;
            try
            {
                string highLink = HighLink(workingDir);
                // Without a package copy nothing is written, and recoveryMessage stays empty.
                if (!Directory.Exists(highLink))
                {
                    ErrorLogger.addToLog("Recovery: no package files in " + highLink, "GenerateRecoveryFiles", LogLevel.ERROR);
                    return false;
                }
                // For example, workingDir "C:\W" gives
                // "C:\W\SWUpgrade\FlashDisk\HighLink\Config\Odu\recovery.ini".
                string file = highLink + RecoveryFile.Replace("/", "\\");
                // The Config\Odu folder may be missing from the copy, and WriteAllLines would
                // throw if it were.
                Directory.CreateDirectory(Path.GetDirectoryName(file));
                // CpuId is written as the enum's number, not its name.
                File.WriteAllLines(file, new[]
                {
                    "[Recovery]",
                    "SerialNumber=" + recoveryData.SerialNumber,
                    "FreqId=" + recoveryData.FreqId,
                    "SectorId=" + recoveryData.SectorId,
                    "ChannelBandwidth=" + recoveryData.ChannelBandwidth,
                    "CpuId=" + (int)recoveryData.CpuId
                });
                // UploadFilesFtp takes this text only for its success log line.
                recoveryMessage = string.Format("recovery of {0} (serial {1}, sector {2})", recoveryData.Ip, recoveryData.SerialNumber, recoveryData.SectorId);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        public bool UploadFilesFtp(string workingDir, string ipAddress, GlobalConsts.eCPUId cpuId, string recoveryMessage)
        {
            string highLink = HighLink(workingDir);
            // ForCpu picks the file lists by CPU, and a CPU it does not list gets the general 5000
            // lists.
            var site = SiteForSWU.ForCpu(new SiteDataSwu { IPAddress = ipAddress, CpuId = cpuId });
            try
            {
                // The unit is opened before any FTP connection is tried.
                CSWUHandler.RunOpenSecurity(ipAddress);
                using (var client = new FtpClientExt())
                {
                    client.Host = ipAddress;
                    client.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
                    // Folders are created parent first ("" is the root itself), because each later
                    // folder needs its parent to exist.
                    foreach (string folder in new[] { "", "/Bin", "/CFG", "/MNG", "/Config", "/Config/Odu", "/Config/Defaults" })
                    {
                        if (!client.DirectoryExists(CSWUHandler.SWU_ODU_ROOT_FOLDER + folder))
                        {
                            client.CreateDirectory(CSWUHandler.SWU_ODU_ROOT_FOLDER + folder);
                        }
                    }
                    foreach (string file in site.OduBinFiles.Values)
                    {
                        // ODU image files are required: a missing one throws inside Upload, and
                        // the whole method then returns false.
                        Upload(client, highLink, file, true);
                    }
                    foreach (string file in site.ConfigFiles.Values)
                    {
                        // Configuration files are optional, so missing ones are skipped.
                        Upload(client, highLink, file, false);
                    }
                    // Throws, and so returns false, when GenerateRecoveryFiles has not written
                    // this file.
                    Upload(client, highLink, RecoveryFile, true);
                }
                GlobalMethods.Log("Recovery files uploaded: " + recoveryMessage, false);
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        public bool ResetDeviceViaTelnet(string ipAddress)
        {
            try
            {
                using (var telnet = new TelnetConnection(ipAddress, 23))
                {
                    // A connection that could not be made means no login and no reboot.
                    if (!telnet.IsConnected)
                    {
                        return false;
                    }
                    // The login waits up to 5000 ms for the unit's answer.
                    string answer = telnet.Login(GlobalMethods.GetAppSettingsKey("swutelnetuser"), GlobalMethods.GetAppSettingsKey("swutelnetpassword"), 5000);
                    // No answer, or a refusal (as 008 TelnetAuthentificationService reads it): not logged in, no reboot.
                    if (string.IsNullOrEmpty(answer) || answer.Contains("Login incorrect"))
                    {
                        return false;
                    }
                    telnet.WriteLine("reboot");
                    // True means only that the reboot command was sent, not that the unit
                    // restarted.
                    return true;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        private static string HighLink(string workingDir)
        {
            return workingDir + "\\SWUpgrade\\FlashDisk\\HighLink";
        }

        private static void Upload(FtpClientExt client, string highLink, string file, bool required)
        {
            // For example, "/Bin/x" becomes highLink + "\Bin\x"; the remote name keeps the
            // slashes.
            string source = highLink + file.Replace("/", "\\");
            if (!File.Exists(source))
            {
                if (required)
                {
                    throw new FileNotFoundException("Recovery file missing", source);
                }
                return;
            }
            client.Upload(source, CSWUHandler.SWU_ODU_ROOT_FOLDER + file);
        }
    }
}
