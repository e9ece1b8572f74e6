/*
 * Contract for a model that requests the active alarms table asynchronously and looks up an
 * interface description, with both calls scoped by a community type.
 */
namespace WmuxMVCInterfaces
{
    using System;
    using WmuxCommonCS;

    public interface IActiveAlarmsModel
    {
        void Dispose();

        void GetActiveAlarmsTableAsynch(GlobalConsts.eCommunityType p_communityType);
        String GetInterfaceDescription(string p_interfaceIndex, GlobalConsts.eCommunityType p_communityType);
    }
}
