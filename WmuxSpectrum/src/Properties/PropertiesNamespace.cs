// Three files import WmuxSpectrum.Properties (the project's resources namespace) but take no member
// from it; a namespace exists in an assembly only through a type, so this empty marker holds it.
namespace WmuxSpectrum.Properties
{
    internal static class PropertiesNamespace
    {
    }
}
