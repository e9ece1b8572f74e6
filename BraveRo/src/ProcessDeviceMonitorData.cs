using System.Windows.Forms;
using WmuxCommonCS;
using WmuxBusinessLogic;

namespace BraveRo
{
    /// <summary>
    /// Callback for TDM MON refresh event
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    public delegate void DeviceMonitorDataUpdatedHandler(object sender, DeviceMonitorDataUpdatedEventArgs e);

    /// <summary>
    /// Callback for a failed site reflector query.
    /// </summary>
    /// <param name="p_community">Community type</param>
    /// <param name="p_queryStage">Query stage</param>
    public delegate void SiteReflectorFailedHandler(GlobalConsts.eCommunityType p_community, GlobalConsts.eQueryStages p_queryStage);

    /// <summary>
    /// Callback for a site reflector query stage.
    /// </summary>
    /// <param name="p_queryStage">Query stage</param>
    public delegate void SiteReflectorHandler(GlobalConsts.eQueryStages p_queryStage);

    /// <summary>
    /// Callback for a completed transition.
    /// </summary>
    /// <param name="sender"></param>
    /// <param name="e"></param>
    public delegate void TransitionCompletedHandler(object sender, TransitionCompletedEventArgs e);
}
