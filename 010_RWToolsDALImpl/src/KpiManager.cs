using System;
using Caliburn.Micro;
using WmuxCommonCS;
using static WmuxCommonCS.BLConsts;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.RW_Tools;

namespace RW_ToolsDALImpl
{
    class KpiManager : IKpiManager
    {
        private ISoftwareUpgradeProvider _swuProvider;

        #region public methods

        public void StartKpiProcess()
        {
            InitManager();
            try
            {
                var inPath = GlobalConsts.NmsTempFolderRnmsPath + "inapi.json.kpi";
                var outPath = GlobalConsts.NmsTempFolderRnmsPath + "outapi.json";

                if (!System.IO.File.Exists(inPath))
                {
                    ErrorLogger.addToLog("missing devices file for backup", "StartLoggingProcess", LogLevel.Error);
                    return;
                }
                DesCrypto.DecryptFile(inPath, outPath, GlobalMethods.GetAppSettingsKey("mdapi"));

                if (System.IO.File.Exists(outPath))
                {
                    var param = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<IApiHelper>().LoadJson(outPath);
                    System.IO.File.Delete(outPath);
                    SnmpcDataKPICallBack(param);
                }
                else
                {
                    ErrorLogger.addToLog("missing decrypted file for backup", "StartLoggingProcess", LogLevel.Error);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.Message, e.StackTrace);
            }
        }

        #endregion

        #region private methods

        internal void SnmpcDataKPICallBack(ApiParams apiParams)
        {
        }

        internal void InitManager()
        {
            _swuProvider = IoC.Get<IServiceLocator>().ServiceFactory<ISingletoneServiceFactory>().Service<ISoftwareUpgradeProvider>();
        }

        #endregion

        public void Cleanup()
        {
            if (_swuProvider != null)
            {
                _swuProvider.CleanUp();
                _swuProvider = null;
            }
        }
    }
}
