/*
 * Gives callers the tool managers and providers, building a new instance on every property read,
 * so a caller must keep the returned object to reuse its state. SwuProvider and RestoreProvider
 * each create a new BL service through DataAccessBase. If that service is null, the getter only
 * logs it and still builds the provider. SNMP communication goes through a
 * CBLCommunicationAdapter. GetMyProjectType maps the unit family from DataAccessBase to the
 * project type the upgrade code expects.
 */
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
				// A new service on each read, so two reads give two independent providers.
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
                // The log text names SwuProvider even though this getter is RestoreProvider.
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

		/// <summary>
		/// Each read runs the manager's constructor again, which rereads the settings and may start
		/// syslog.
		/// </summary>
		public IPeriodicLoggerManager PeriodicLogger { get { return new PeriodicLoggingManager(); } }

		/// <summary>
		/// Each read also sets IndirectBackup to false in the constructor.
		/// </summary>
		public IScheduledBackupManager ScheduledBackupManager { get { return new ScheduledBackupManager();} }

		public IKpiManager KpiManager { get { return new KpiManager();} }

		public void Dispose()
		{
		}


        /// <summary>
        /// The unit family of the sysObjectID (DataAccessBase), as the kind of upgrade device that
        /// the upgrade provider creates for it: HBS a base station, HSU a subscriber unit, ISU/GSU
        /// the sync units, GSS and the 2000 series as they are named there.
        /// </summary>
        GlobalConsts.eProjectType IToolAccess.GetMyProjectType(string sysObjectId)
        {
            // The base method yields the family; only the cases below are translated.
            var family = base.GetMyProjectType(sysObjectId);
            switch (family)
            {
                case GlobalConsts.eProjectType.PT_ORION: return GlobalConsts.eProjectType.eBtsUnii;
                case GlobalConsts.eProjectType.PT_VENUS: return GlobalConsts.eProjectType.eBtsUlc;
                case GlobalConsts.eProjectType.PT_URANUS: return GlobalConsts.eProjectType.eIsu;
                case GlobalConsts.eProjectType.PT_URANUS_3K: return GlobalConsts.eProjectType.eGsu;
                case GlobalConsts.eProjectType.PT_NEPTUNE: return GlobalConsts.eProjectType.Gss;
                case GlobalConsts.eProjectType.PT_HALO2K: return GlobalConsts.eProjectType.JalnoVia;
                // A family without a mapping, including whatever the base returns for an unknown
                // ID, is passed through unchanged.
                default: return family;
            }
        }
	}
}
