// ReSharper disable CheckNamespace

using System.Collections.Generic;
using WmuxCommonCS;


namespace WmuxDALCommon
{
    /// <summary>
    /// Detection variant of QueriesHelper; its constructor only fills the stage-to-query table.
    /// </summary>
    public class DetectionQueriesHelper : QueriesHelper
    {
        public DetectionQueriesHelper()
            : base()
        {
            // Replaces the table left by the base constructor with eight stage entries, each
            // backed by its own new query instance; a repeated key would make the initializer
            // throw ArgumentException during construction.
            _queries = new Dictionary<GlobalConsts.eQueryStages, ITypeQueryBase>
            {
                { (GlobalConsts.eQueryStages.AGENT),            new AgentQuery() },
                { (GlobalConsts.eQueryStages.IP_ADDRESS),       new IpAddressQuery() },
                { (GlobalConsts.eQueryStages.CONNECTION_TYPE),  new ConnectionTypeQuery() },
                { (GlobalConsts.eQueryStages.MAC_ADDRESS),      new MacAddressQuery() },
                { (GlobalConsts.eQueryStages.SET_MODE),         new SetModeQuery() },
                { (GlobalConsts.eQueryStages.SUB_PROJECT_TYPE), new SubProjectTypeQuery() },
                { (GlobalConsts.eQueryStages.IP_ADDRESS_IN_CPE),new IpAddressInCpeQuery() },
                { (GlobalConsts.eQueryStages.SW_CAPABILITY),    new SwCapabilityQuery() }
            };
        }
    }
}
