/*
 * Abstract, serializable set of performance-monitoring query criteria (community, service, port,
 * interval, table, index) with a dirty flag. Subclasses define how criteria are compared, copied
 * and cleared.
 */
using System;
using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    [Serializable]
    public abstract class PMCriteriaBase
    {
        public GlobalConsts.eCommunityType Community;
        public CPMModelBase.eService Services;
        public CPMModelBase.eEthPorts EthPort;
        public CPMModelBase.eIntervalType Interval;
        public CPMModelBase.eTables Table;
        public int Index;
        public bool IsDirty;

        public abstract bool CompareTo(PMCriteriaBase NewCriteria);
        public abstract bool CopyTo(PMCriteriaBase NewCriteria);
        public abstract void Clear();
    }//end class PMCriteriaBase
}
