using System;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALCommon.SoftwareUpgrade;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.SwuAPI;
using WmuxDALIntefaces.RW_Tools;
using WmuxSnmpMng;

namespace RW_ToolsDALImpl
{
    public class ToolsAccessController : DataAccessBase, IToolAccess, IDisposable
	{
		public void Init()
		{
		}

		public ISoftwareUpgradeProvider SwuProvider
		{
			get
			{
				var newBlServ = CreateBlService();
				if (newBlServ == null)
				{
					ErrorLogger.addToLog("ToolsAccessController::SwuProvider - service was not created", string.Empty, LogLevel.Error);
				}

				return new SoftwareUpgradeProvider(newBlServ);
			}
		}

	    public IRestoreProvider RestoreProvider
	    {
            get
            {
                var newBlServ = CreateBlService();
                if (newBlServ == null)
                {
                    ErrorLogger.addToLog("ToolsAccessController::SwuProvider - service was not created", string.Empty, LogLevel.Error);
                }

                return new RestoreProvider(newBlServ);
            }
        }

		protected override ICommunicationAdapter GetSnmpCommunicationAdapter(SBLControllerParams blParams)
		{
			return new CBLCommunicationAdapter(blParams, true);
		}

		public IPeriodicLoggerManager PeriodicLogger { get { return new PeriodicLoggingManager(); } }

		public IScheduledBackupManager ScheduledBackupManager { get { return new ScheduledBackupManager();} }

		public IKpiManager KpiManager { get { return new KpiManager();} }

		public void Dispose()
		{
		}


        GlobalConsts.eProjectType IToolAccess.GetMyProjectType(string sysObjectId)
        {
            return base.GetMyProjectType(sysObjectId);
        }
	}
}
