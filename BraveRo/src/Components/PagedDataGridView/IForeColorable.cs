using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;
using System.Reflection.Emit;
using WmuxCommonCS;

namespace BraveRo.Components.PagedDataGridView
{
    /// <summary>
    /// Interface of LC event types.
    /// </summary>
    public interface IForeColorable
    {
        /// <summary>
        /// Gets the fore color.
        /// </summary>
        Color ForeColor { get; }
        /// <summary>
        /// Gets or sets the severity of some event.
        /// </summary>
        GlobalConsts.eTrapType Severity { get; set; }
    }
}
