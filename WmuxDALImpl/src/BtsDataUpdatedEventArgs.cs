/*
 * Event arguments for a finished query stage: QueryStage is fixed at construction, while Results,
 * CpeId and NumberOfLinks stay settable; NumberOfLinks is not set by either constructor and stays
 * 0 until assigned.
 */
using System;
using WmuxCommonCS;

namespace WmuxDALImpl
{
    internal class BtsDataUpdatedEventArgs : EventArgs
    {
        internal int NumberOfLinks { get; set; }
        internal int CpeId { get; set; }
        
        internal GlobalConsts.eQueryStages QueryStage{ get; private set; }
        internal object Results { get; set; }

        internal BtsDataUpdatedEventArgs(GlobalConsts.eQueryStages queryStage)
        {
            QueryStage = queryStage;
        }

        internal BtsDataUpdatedEventArgs(GlobalConsts.eQueryStages queryStage, object results, int cpeId)
        {
            QueryStage = queryStage;
            Results = results;
            CpeId = cpeId;
        }
    }
}
