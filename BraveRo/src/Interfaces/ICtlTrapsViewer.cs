using System.Drawing;
using System.IO;
using WmuxCommonCS;

namespace BraveRo.Interfaces
{
    /// <summary>
    /// Trap viewer interface.
    /// </summary>
    public interface ICtlTrapsViewer
    {
        /// <summary>
        /// Gets or sets logToFile value.
        /// </summary>
        bool LogToFile {get; set;}

        /// <summary>
        /// Gets or sets logger back color value.
        /// </summary>
        Color LoggerBackColor {get; set;}

        /// <summary>
        /// Refresh viewer method.
        /// </summary>
        void RefreshViewer();

        /// <summary>
        /// Add line to viewer.
        /// </summary>
        /// <param name="sLine">Content</param>
        /// <param name="p_ipAddress">IP address</param>
        /// <param name="p_TrapType">Trap type of alarm</param>
        void AddLine(string sLine, string p_ipAddress, GlobalConsts.eTrapType p_TrapType);

        /// <summary>
        /// Add line to viewer (no Ip address).
        /// </summary>
        /// <param name="sLine">Content</param>
        /// <param name="p_TrapType">Trap type of alarm</param>
        void AddLine(string sLine, GlobalConsts.eTrapType p_TrapType);

        /// <summary>
        /// Gets file path value.
        /// </summary>
        string FilePath { get; }

        /// <summary>
        /// Close log file.
        /// </summary>
        /// <returns>True - if file closed successully, False otherwise.</returns>
        bool CloseFile();

        /// <summary>
        /// Open log file.
        /// </summary>
        /// <param name="sFilePath">File path</param>
        /// <returns>True - if file opened, False otherwise.</returns>
        bool OpenFile(string sFilePath);
    }
}
