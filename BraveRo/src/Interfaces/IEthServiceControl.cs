using System.Windows.Forms;
using WmuxCommonCS;

namespace BraveRo.Interfaces
{
    /// <summary>
    /// A component utilizing the IEthServiceControl functionality provides a way to proceed
    /// an ethernet service statistics basic methods.
    /// </summary>
    public interface IEthServiceControl
    {
        /// <summary>
        /// Clear updated control data.
        /// </summary>
        /// <param name="isAraSupported">ARA mode feature flag indicator</param>
        void Clear(bool isAraSupported);

        /// <summary>
        /// Clear updated remote site control data.
        /// </summary>
        /// <param name="isAraSupported">ARA mode feature flag indicator</param>
        void ClearRemoteMonitor(bool isAraSupported);

        /// <summary>
        /// Adjust control size, based on monitor control size.
        /// </summary>
        void Adjust();

        /// <summary>
        /// Ethernet troughput changes.
        /// </summary>
        /// <param name="communityType">Community type</param>
        void ARAEthTroughputUpdate(GlobalConsts.eCommunityType communityType);

        /// <summary>
        /// Update control GUI.
        /// </summary>
        /// <param name="isLocal">Local/Remote monitoring indicator</param>
        void UpdateControl(bool isLocal);

        /// <summary>
        /// Gets or sets monitor enabled value
        /// </summary>
        bool MonitorEnabled { get; set; }
        /// <summary>
        /// Gets or sets ARA controls visibility
        /// </summary>
        bool VisibleEth { get; set; }
        /// <summary>
        /// Gets or sets display name
        /// </summary>
        string Name { get; set; }
        /// <summary>
        /// Gets control
        /// </summary>
        Control Control { get; }
        /// <summary>
        /// Gets or sets the area of control that is docked
        /// </summary>
        DockStyle Dock { set; }
        /// <summary>
        /// Clean ethernet service control components
        /// </summary>
        void Dispose();
        /// <summary>
        /// Gets or sets visible indicator
        /// </summary>
        bool Visible { get; set; }

    }
}
