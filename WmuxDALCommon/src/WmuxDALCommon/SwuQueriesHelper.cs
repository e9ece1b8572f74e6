// ReSharper disable CheckNamespace

using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALCommon
{
	/// <summary>
	/// Software-update variant of QueriesHelper; its constructor only fills the stage-to-query
	/// table.
	/// </summary>
	public class SwuQueriesHelper : QueriesHelper
	{
		public SwuQueriesHelper()
			: base()
		{
			// Replaces the table left by the base constructor with seventeen stages, each backed
			// by a new query instance. Lookups go by the stage key, not the class name, so for
			// example SWUPDATE_CONFIRM is served by ManagerIpQuery. AGENT, IP_ADDRESS and
			// SW_CAPABILITY use the same query types as the detection helper, but each helper
			// builds its own instances. A repeated key would make the initializer throw
			// ArgumentException during construction.
			_queries = new Dictionary<GlobalConsts.eQueryStages, ITypeQueryBase>
			{
				{ GlobalConsts.eQueryStages.AGENT,                      new AgentQuery() },
				{ GlobalConsts.eQueryStages.UPDATE_AGENT_VERSION,       new PostAgentQuery() },
				{ GlobalConsts.eQueryStages.DETECTION,                  new DetectionQuery() },
				{ GlobalConsts.eQueryStages.INVENTORY,                  new InventoryQuery() },
                { GlobalConsts.eQueryStages.LINKS_CONFIG,               new LinksConfigQuery() }, 
                { GlobalConsts.eQueryStages.IP_ADDRESS,                 new IpAddressQuery() },
                { GlobalConsts.eQueryStages.UPDATE_SWU_STATUS,          new UlcSwuStatusQuery() },
                { GlobalConsts.eQueryStages.UPDATE_SWU_ERROR,           new UlcSwuErrorQuery() },
                { GlobalConsts.eQueryStages.UPDATE_SWU_METADATA,        new UlcSwuMetadataQuery() },
                { GlobalConsts.eQueryStages.SWUPDATE_CONFIRM,           new ManagerIpQuery() },
                { GlobalConsts.eQueryStages.SWUPADTE_QUERY_BUR,         new UpdateUpTimeForSwuBackupRestoreQuery() },
                { GlobalConsts.eQueryStages.SW_CAPABILITY,              new SwCapabilityQuery() },
                { GlobalConsts.eQueryStages.KPI,                        new KPIQuery() },
                { GlobalConsts.eQueryStages.VXWORKS2LINUX,              new SwuVxWorks2LinuxStatusQuery() },
                { GlobalConsts.eQueryStages.PRE_COMBO,                  new PreComboQuery() },
                { GlobalConsts.eQueryStages.VALIDATION_RESTORE_BACKUP,  new RestoreValidationQuery() },
                { GlobalConsts.eQueryStages.EXIT_SECURED_SWU,           new SecuredSwuOtpQuery() }
			};
		}
	}
}
