/*
 * Runs one scheduled backup of the listed units. The constructor reads the settings, starts syslog
 * when enabled and clears IndirectBackup. StartProcess decrypts the device list to a temporary
 * JSON file, loads it, deletes it and hands the units to the upgrade provider in scheduled-backup
 * mode as IpCommunityPair entries. When the provider has loaded them, a process controller is
 * created and started, first through an FTPS server when ISwuSettings enables FTP transfer. The
 * provider's ProcessFinished event raises OnTaskFinished. Each handler detaches itself, so each
 * step runs once per run.
 */
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxCommonCS.Modules.Classes;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxDALIntefaces.RW_Tools;
using BrireNor.Helpers;
using BrireNor.UpgradeTools;
using System;
using System.Collections.Generic;
using System.Linq;

namespace RW_ToolsDALImpl
{
    internal class ScheduledBackupManager : IScheduledBackupManager
    {
        #region Fields

        private readonly IRuntimeSettingsSnmpc _settings;
        private ISoftwareUpgradeProvider _swuProvider;
        /// <summary>
        /// Created only after the provider has loaded the units; Cleanup disposes it.
        /// </summary>
        private IUpgradeProcessController _controller;
        public event Action OnTaskFinished;
        private string _thisCyclePath;

        #endregion

        #region Ctr

        public ScheduledBackupManager()
        {
            _settings = IoC.Get<IRuntimeSettingsSnmpc>();
            if (_settings.SyslogSettings.EnableSyslogging)
            {
                SysLogger.StartSysLogger(_settings.SyslogSettings.ServerIp, _settings.SyslogSettings.Port);
            }
            _thisCyclePath = _settings.PeriodicLoggingSettings.GetXmlFullPath();
            _settings.IndirectBackup = false;
        }

        #endregion


        #region Pub Methods

        public void StartProcess()
        {
            InitManager();
            try
            {
                var inPath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.backup";
                var outPath = GlobalConsts.NmsTempFolderRnmsPath + "outapi.json";

                if (!System.IO.File.Exists(inPath))
                {
                    ErrorLogger.addToLog("missing devices file for backup", "StartLoggingProcess", LogLevel.Error);
                    return;
                }

                // Always true after the check above; decrypts in memory and writes the plaintext
                // to outPath.
                if (System.IO.File.Exists(inPath))
                {
                    var outputStr = DesCrypto.Decrypt(System.IO.File.ReadAllText(inPath), GlobalMethods.GetAppSettingsKey("mdapi"));
                    System.IO.File.WriteAllText(outPath, outputStr);
                }
                IServiceLocator serviceLocator = IoC.Get<IServiceLocator>();
                IApiHelper helper = serviceLocator.ServiceFactory<ISingletoneServiceFactory>().Service<IApiHelper>();
                if (System.IO.File.Exists(outPath))
                {
                    ApiParams param;
                    try
                    {
                        param = helper.LoadJson(outPath);
                    }
                    finally
                    {
                        // Runs even if LoadJson throws, so the plaintext device list does not stay
                        // on disk.
                        System.IO.File.Delete(outPath);
                    }
                    InitializeProcess(param);
                }
                else
                {
                    ErrorLogger.addToLog("missing decrypted file for backup", "StartLoggingProcess", LogLevel.Error);
                    return;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }
        }

        public void Cleanup()
        {
            if (_controller != null)
            {
                _controller.Dispose();
                _controller = null;
            }
            if (_swuProvider != null)
            {
                _swuProvider.CleanUp();
                _swuProvider = null;
            }
        }
        #endregion

        #region Private methods


        internal void InitializeProcess(ApiParams apiParams)
        {
            // Handlers are attached before InitDevicesForSwu, so events raised while the units
            // load are received.
            _swuProvider.DevicesLoadingFinished += SwuProviderOnDevicesLoadingFinished;
            _swuProvider.ProcessFinished += SwuProviderOnProcessFinished;
            _swuProvider.InitDevicesForSwu(PrepareDevicesForBackup(apiParams));
        }

        private void SwuProviderOnProcessFinished()
        {
            // Detached before raising, so a repeated ProcessFinished does not raise OnTaskFinished
            // again.
            _swuProvider.ProcessFinished -=SwuProviderOnProcessFinished;
            if (OnTaskFinished != null)
            {
                OnTaskFinished();
            }
        }

        private void SwuProviderOnDevicesLoadingFinished()
        {
            // Detached so that a second loading event does not create a second controller.
            _swuProvider.DevicesLoadingFinished -= SwuProviderOnDevicesLoadingFinished;
            _controller = UpgradeProcessFactory.GetProcessController(_swuProvider, null);
            // A null or false setting skips the FTPS server and starts the process directly.
            if (IoC.Get<ISwuSettings>().FtpFileTransferring.HasValue && IoC.Get<ISwuSettings>().FtpFileTransferring == true)
            {
                _controller.OnFtpServerStarted += ControllerOnFtpServerStarted;
                _controller.StartFtpsServer();
            }
            else
            {
                _controller.StartProcess();
            }
        }

        private void ControllerOnFtpServerStarted()
        {
            // The process starts only after the FTPS server reports it has started.
            _controller.OnFtpServerStarted -= ControllerOnFtpServerStarted;
            _controller.StartProcess();
        }

        internal void InitManager()
        {
            _swuProvider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
            // The mode is set here, before InitializeProcess hands over the units.
            _swuProvider.ProviderMode = GlobalConsts.SwuProviderMode.ScheduledBackup;
        }

        private List<BLConsts.IpCommunityPair> PrepareDevicesForBackup(ApiParams apiParams)
        {
            // One pair per entry; a null apiParams or DevicesAccess throws, and StartProcess's
            // catch logs it.
            return apiParams.DevicesAccess.Select(device => new BLConsts.IpCommunityPair(
            device.Ip,
            device.WriteCommunity,
            device.AuthUsername,
            device.AuthPassword,
            GlobalMethods.GetAuthMode(device.AuthType),
            GlobalMethods.GetPrivacyMode(device.EncryptType),
            GlobalMethods.GetSnmpMode(device.Protocol)
             )).ToList();
        }


        #endregion
    }
}
