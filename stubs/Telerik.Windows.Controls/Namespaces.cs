// Stands in for Telerik namespaces that parts import without calling anything from them:
// Telerik.Windows.Data, Telerik.Windows.Data.Extensions, Telerik.Windows.Controls.DataVisualization
// and Telerik.Windows.Controls.DataVisualization.Common.
namespace Telerik.Windows.Data
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telerik.Windows.Data.Extensions
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telerik.Windows.Controls.DataVisualization
{
    internal static class NamespaceMarker
    {
    }
}

namespace Telerik.Windows.Controls.DataVisualization.Common
{
    internal static class NamespaceMarker
    {
    }
}
