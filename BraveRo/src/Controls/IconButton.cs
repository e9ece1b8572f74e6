using System.Windows.Controls;

namespace BraveRo.Controls
{
    /// <summary>
    /// The toolbar button of the main screens' grids (016 CpeGridView): a plain Button whose content is
    /// its icon or caption.
    /// </summary>
    public class IconButton : Button
    {
    }
}
