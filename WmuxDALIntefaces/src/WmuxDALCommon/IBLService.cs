/*
 * Defines the business-logic service. It queues IBLQueryMP queries per community and delivers
 * results to callbacks registered with a results table, IP address and session ID; deregistering
 * takes the same IP and session. StartWork and StopWork bracket the running period that IsRunning
 * reports. Scheduled actions are added with an interval and a handler, and removed by action name
 * or by string ID.
 */
using System;
using System.Collections.Generic;

using WmuxCommonCS;

using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public interface IBLService
    {
        #region Query

        void EnqueueQuery(IBLQueryMP query, GlobalConsts.eCommunityType community);

        void ResultsRegistration(Dictionary<string, SNMPVariable> resultsTable,
            string ipAddress, string sessionId, Action<object, MessageBaseEventArgs> deviceDataUpdated);

        void ResultsDeRegistration(string ipAddress, string sessionId);

        #endregion

        #region Service Timing

        void StartWork();

        void StopWork();

        #endregion
        
        #region Automation

        void AddActionToScheduler(SchedulerData schedulerData, int interval, Action<object> handler);

        void RemoveActionFromScheduler(BLConsts.eMpScheduleActions actionName);

        void RemoveActionFromScheduler(string id);

        #endregion


        void SetObjData(IBLQueryMP query);

        void SetHexData(string variable, int index, byte[] bytesData, GlobalConsts.eCommunityType community, string sesionId);

        GlobalConsts.eProjectType GetMyProjectType(string objectId);

        bool IsRunning { get; }

        event EventHandler<MessageBaseEventArgs> UIResponseArrived;

        event EventHandler<MessageBaseEventArgs> UISetResponseArrived;

        int ShortDetectorTimeOutInterval { get; }

        /// <summary>
        /// Removes queued queries of the listed stages for one site.
        /// </summary>
        void CleanQueuedQueries(GlobalConsts.eSites site, List<GlobalConsts.eQueryStages> queries);

    }
}
