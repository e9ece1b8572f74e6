// Stands in for the namespaces Caliburn.Micro.Logging and Caliburn.Micro.Extensions, which parts
// import without calling anything from them.
namespace Caliburn.Micro.Logging
{
    internal static class NamespaceMarker
    {
    }
}

namespace Caliburn.Micro.Extensions
{
    internal static class NamespaceMarker
    {
    }
}
