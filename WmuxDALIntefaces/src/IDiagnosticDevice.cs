/*
 * Selectable diagnostic entry that wraps an IDevice with its name and IP.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IDiagnosticDevice : IModel
    {
        bool IsSelected { get; set; }
        string Name { get;}
        string Ip { get;}
        IDevice Device { get;}
    }
}
