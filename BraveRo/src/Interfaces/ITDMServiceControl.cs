using System.Windows.Forms;
using System.Drawing;
using WmuxCommonCS;

 
namespace BraveRo.Interfaces
{
    /// <summary>
    /// A component utilizing the ITDMServiceControl functionality provides a way to proceed
    /// a chart TDM statistics basic methods.
    /// </summary>
    public interface ITDMServiceControl
    {
        /// <summary>
        /// Update current drops values - update data in chart series.
        /// </summary>
        /// <param name="p_clearCounters">Flag for clear counters</param>
        /// <param name="p_isLocal">Flag for local update</param>
        /// <returns>True - Setting drops succeed, False otherwise</returns>
        bool setTdmCurrentDrops(bool p_clearCounters, bool p_isLocal);

        /// <summary>
        /// Update line statuses on GUI.
        /// </summary>
        /// <param name="p_isLocal">Flag for local update</param>
        /// <returns>True for success, False for failure</returns>
        bool setLineStatuses(bool p_isLocal);

        /// <summary>
        /// Remote ODU traffic update - only ARA.
        /// </summary>
        /// <param name="p_clearCounters">Flag for clear counter</param>
        /// <param name="p_communityType">Community type</param>
        void araTdmQualityUpdate(bool p_clearCounters, GlobalConsts.eCommunityType p_communityType);

        /// <summary>
        /// Adjust size.
        /// </summary>
        void adjust();

        /// <summary>
        /// Clear chart data.
        /// </summary>
        /// <param name="p_isARASupported">ARA mode feature flag indicator</param>
        void clear(bool p_isARASupported);

        /// <summary>
        /// Update context menu - check/unchecked items.
        /// </summary>
        void updateContextMenu();

        /// <summary>
        /// Clear chart data.
        /// </summary>
        /// <param name="p_isARASupported">ARA mode feature flag indicator</param>
        void ClearRemote(bool p_isARASupported);

        /// <summary>
        /// update ARA TDM view according to how many ports allocated
        /// </summary>
        void UpdatePorts();

        /// <summary>
        /// Gets or sets the edges of the container to which the control is anchored.
        /// </summary>
        AnchorStyles Anchor { get; set; }

        /// <summary>
        /// Gets or sets the current location 
        /// </summary>
        Point Location { get; set; }

        /// <summary>
        /// Gets or sets unique name.
        /// </summary>
        string Name { get; set; }

        /// <summary>
        /// Gets or sets the current size
        /// </summary>
        Size Size { get; set; }

        /// <summary>
        /// Gets or sets tab index.
        /// </summary>
        int TabIndex { get; set; }

        /// <summary>
        /// Gets or sets indicator of control visibility.
        /// </summary>
        bool Visible { get; set; }

        /// <summary>
        /// Gets parent.
        /// </summary>
        Control Control { get; }

        /// <summary>
        /// Gets or sets monitor enabled flag.
        /// </summary>
        bool MonitorEnabled { get; set; }

        /// <summary>
        /// Gets or sets ARA controls visibilyty flag.
        /// </summary>
        bool VisibleTDMViewAra { get; set; }

        /// <summary>
        /// Gets or sets height.
        /// </summary>
        int Height { get; set; }

        /// <summary>
        /// Gets or sets top.
        /// </summary>
        int Top { get; set; }

        /// <summary>
        /// Clean TDM service control components.
        /// </summary>
        void Dispose();

        /// <summary>
        /// indicator of current counters TDM mode
        /// </summary>
        bool CountersCurrentMode { get; set; }
    }
}
