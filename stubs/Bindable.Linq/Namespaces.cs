// Stands in for the namespace Bindable.Linq.Windows, which a part imports without calling anything
// from it.
namespace Bindable.Linq.Windows
{
    internal static class NamespaceMarker
    {
    }
}
