using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using Caliburn.Micro;
using BrireNor.Helpers;
using BrireNor.WinForm;
using WmuxCommonCS;
using WmuxDALIntefaces;
using ZalmeRio;
using SiteDataSwu = WmuxCommonCS.SiteDataSwu;

namespace BrireNor.UpgradeTools
{
    /// <summary>How the unit is part of a hybrid point-to-point link (its generated files differ).</summary>
    public enum PtpLinkModes
    {
        None,
        HbsHybrid,
        CpeHybrid
    }

    /// <summary>
    /// The file-based upgrade of an SNMP-managed unit (VxWorks ODU), the same steps as 017's WinForms
    /// screen: the package is copied to the unit's work folder, the unit's configuration files are
    /// taken (or a backup is made), the package's generator (su.bat) writes the unit's new files, the
    /// unit is set to upgrade mode over SNMP, the files are put on it by FTP, and it is set back to
    /// normal run (updated), then reset when the run asks for it.
    /// </summary>
    public abstract class UpgradeSnmpBasedProcessController : UpgradeProcessControllerBase
    {
        private const string OduRoot = CSWUHandler.SWU_ODU_ROOT_FOLDER;

        protected UpgradeSnmpBasedProcessController(ISoftwareUpgradeProvider provider, PackageServiceProvider packageService)
            : base(provider, packageService)
        {
        }

        /// <summary>
        /// The unit's default upload lists: the CPU's ODU image (017's file lists of the 5000 family,
        /// 013 SiteForSWU5000*) and the common text and configuration files. False for a unit whose
        /// CPU is not known.
        /// </summary>
        protected virtual bool FillDeviceFilesToUpload(ISnmpBasedDeviceForSwu device)
        {
            SiteForSWU site = SiteForSWU.ForCpu(new SiteDataSwu { IPAddress = device.IpAddress, CpuId = device.CpuType, ProjectType = device.ProjectType, LinkType = device.ProjectType });
            Replace(device.OduBinFiles, site.OduBinFiles.Values);
            Replace(device.IduBinFiles, site.IduBinFiles.Values);
            Replace(device.TextFiles, site.TextFiles.Values);
            Replace(device.ConfigFiles, site.ConfigFiles.Values);
            device.FilesToDelete.Clear();
            return device.OduBinFiles.Count > 0 || site.CpuDetected;
        }

        private static void Replace(List<string> list, IEnumerable<string> values)
        {
            list.Clear();
            list.AddRange(values);
        }

        /// <summary>Adds what a hybrid link's unit needs besides its lists (the 5K controller).</summary>
        protected virtual void OnNewFilesGenerated(ISnmpBasedDeviceForSwu device, PtpLinkModes ptpLinkMode)
        {
        }

        /// <summary>The package copy for the unit is in place (the 5K controller renames its tree). False stops the unit.</summary>
        protected virtual bool OnCopyDirectoryFinished(ISnmpBasedDeviceForSwu device, string ipToUse)
        {
            return true;
        }

        /// <summary>One unit of the run (on a pool thread): its lists, then the upgrade; the run is told when it is done.</summary>
        public override void DoUpgradeAsYouCan(object state)
        {
            var device = state as ISnmpBasedDeviceForSwu;
            if (device == null)
            {
                return;
            }
            try
            {
                if (IsCanceled)
                {
                    device.Status = SwuStatus.Canceled;
                }
                else
                {
                    device.IsInProcess = true;
                    if (FillDeviceFilesToUpload(device))
                    {
                        ExecuteUpgradeProcess(device);
                    }
                    else
                    {
                        device.Status = SwuStatus.NotSupportedDevice;
                    }
                }
            }
            finally
            {
                device.IsInProcess = false;
                if (device is ISwuDeviceBts)
                {
                    BtsFinished();
                }
                else
                {
                    _swuThreadPoolMechanism.DeviceFinish(device);
                }
            }
        }

        protected void ExecuteUpgradeProcess(ISnmpBasedDeviceForSwu device)
        {
            string ip = m_settings.IsIndirectForSnmpRadius ? device.OriginalIp : device.IpAddress;
            string workFolder = SwuProcessHelper.SwuDestinationPath + ip.Replace(":", "-");
            try
            {
                SwuProcessHelper.CopyDirectory(SwuProcessHelper.SwuSourcePath, workFolder);
                if (!OnCopyDirectoryFinished(device, ip))
                {
                    device.Status = SwuStatus.FailedToCopyHighlinkDirectory;
                    return;
                }
                device.Progress = 20;
                if (IsCanceled)
                {
                    device.Status = SwuStatus.Canceled;
                    return;
                }

                // A backup when the run asks for one, else the configuration files only.
                bool configTaken = m_provider.IsBackupRequired ? PerformBackupDevice(device, false) : CSWUHandler.DownloadConfigurationFiles(ip);
                if (!configTaken)
                {
                    device.Status = m_provider.IsBackupRequired ? SwuStatus.BackupFailed : SwuStatus.FailedDownloadConfigFiles;
                    return;
                }
                device.Status = SwuStatus.DownloadConfigFiles;
                device.Progress = 30;

                string copyDelete;
                string error = CSWUHandler.GenerateNewFiles(ip, ((int)device.CpuType).ToString(), m_packageSevice.IsCpuTypeSupported, out copyDelete);
                if (!string.IsNullOrEmpty(error))
                {
                    device.Status = SwuStatus.FailedToGenerateConfigFiles;
                    device.DescriptionStatus = error;
                    return;
                }
                Dictionary<string, string> copyDeleteFiles;
                if (!string.IsNullOrEmpty(copyDelete))
                {
                    if (!ReadCopyDeleteFile(copyDelete, out copyDeleteFiles))
                    {
                        device.Status = SwuStatus.FailedToGenerateConfigFiles;
                        return;
                    }
                    device.ArrangeCopyDeleteFiles(copyDeleteFiles);
                }
                string highLink = workFolder + "\\SWUpgrade\\FlashDisk\\HighLink";
                OnNewFilesGenerated(device, File.Exists(highLink + "\\MNG\\MibLnk1.txt") ? PtpLinkModes.HbsHybrid
                    : File.Exists(highLink + "\\MNG\\MibLnk2.txt") ? PtpLinkModes.CpeHybrid : PtpLinkModes.None);
                device.Progress = 40;

                device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.SWU_NOW);
                device.Status = SwuStatus.UploadingFiles;
                if (!UploadFilesToDevice(device, ip, highLink))
                {
                    device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.NORMAL_RUN_NO_UPDATE);
                    device.Status = SwuStatus.UploadSwuFailed;
                    return;
                }
                device.ChangeDeviceSetMode(GlobalConsts.eOduSetModes.NORMAL_RUN_UPDATED);
                device.IsFinishedSuccessfully = true;
                device.Progress = 100;
                device.Status = SwuStatus.SwuFinishedSuccessfully;
                if (m_provider.ResetOption == SwuResetOption.Auto_After_Upload)
                {
                    PerformReset(device);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                device.Status = SwuStatus.InternalError;
            }
        }

        /// <summary>Reads the generator's copy/delete list ("path|copy" or "path|delete" a line; "a|b|rename" lines pass).</summary>
        private static bool ReadCopyDeleteFile(string fileName, out Dictionary<string, string> files)
        {
            files = new Dictionary<string, string>();
            foreach (string line in File.ReadAllLines(fileName))
            {
                string[] parts = line.Split('|');
                if (parts.Length == 2)
                {
                    string path = parts[0].Trim().Replace('\\', '/');
                    if (path.IndexOf("highlink", StringComparison.OrdinalIgnoreCase) >= 0)
                    {
                        path = "/" + string.Join("/", path.Split('/').Skip(1));
                    }
                    files[path] = parts[1].Trim();
                }
                else if (parts.Length != 3 || !string.Equals(parts[2].Trim(), "rename", StringComparison.OrdinalIgnoreCase))
                {
                    return parts.Length == 1 && string.IsNullOrWhiteSpace(parts[0]);
                }
            }
            return files.Count > 0;
        }

        /// <summary>Puts the unit's files on it by FTP: deletes first, then ODU, IDU, text and configuration files.</summary>
        private bool UploadFilesToDevice(ISnmpBasedDeviceForSwu device, string ip, string localRoot)
        {
            var logger = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IFtpLoggerService>();
            try
            {
                SwuProcessHelper.StartSecurityTimer();
                CSWUHandler.AddIPForSecurityRelease(ip);
                using (var client = new FtpClientExt())
                {
                    client.Host = ip;
                    client.Credentials = new NetworkCredential(CSWUHandler.FTP_USER_NAME, CSWUHandler.FTP_PASSWORD);
                    foreach (string folder in new[] { "", "/Bin", "/CFG", "/MNG", "/Config", "/Config/Odu", "/Config/Defaults" })
                    {
                        if (!client.DirectoryExists(OduRoot + folder))
                        {
                            client.CreateDirectory(OduRoot + folder);
                        }
                    }
                    foreach (string file in device.FilesToDelete)
                    {
                        if (client.FileExists(OduRoot + file))
                        {
                            client.DeleteFile(OduRoot + file);
                            logger.AddToLog("{0} deleting file. {1}", ip, OduRoot + file);
                        }
                    }
                    var files = device.OduBinFiles.Concat(device.IduBinFiles).Concat(device.TextFiles).Concat(device.ConfigFiles).ToList();
                    int done = 0;
                    foreach (string file in files)
                    {
                        string source = localRoot + file.Replace("/", "\\");
                        if (!File.Exists(source))
                        {
                            // Only the ODU image must be in the package; other files are optional.
                            if (device.OduBinFiles.Contains(file))
                            {
                                ErrorLogger.addToLog("Missing ODU file " + source, "UploadFilesToDevice", LogLevel.ERROR);
                                return false;
                            }
                            continue;
                        }
                        client.Upload(source, OduRoot + file);
                        logger.AddToLog("{0} uploading file. {1}", ip, source);
                        device.FileUploaded(file);
                        device.Progress = 40 + (++done * 55 / Math.Max(1, files.Count));
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                logger.AddToLog("{0} upload files failed. \n msg {1}, \n trace: {2}", ip, ex.Message, ex.StackTrace);
                return false;
            }
            finally
            {
                CSWUHandler.RemoveIPFromSecurityRelease(ip);
            }
        }
    }
}
