/*
 * Performance-monitoring contract: RequestRetrieveData takes the same cancellation callback as
 * ICollectData. Results and problems come back through events that carry collected packet text, an
 * interface-table link status, or the community and query stage that failed.
 */
namespace WmuxMVCInterfaces
{
    using System.Text;

    using WmuxCommonCS;

    public delegate void ResponsePMPackets(StringBuilder p_strBuilder);

    public delegate void ResponseGetPM(bool l_succeed);

    public delegate void UpdatedInterfacesTable(GlobalConsts.eLinkStatus LinkStatus, bool p_forceUpdate);

    public delegate void FailedEventHandler(GlobalConsts.eCommunityType Community, GlobalConsts.eQueryStages queryStage);

    public interface IGetDiagnosticsPMModel
    {
        void RequestRetrieveData(Cancelled IsCancelled);
        event UpdatedInterfacesTable UpdatedInterfacesTableEvent;
        event FailedEventHandler Failed;
        event ResponsePMPackets ResponsePMPacketsHandler;
        void Dispose();
    }
}
