/*
 * Exposes a read-only UI manager and IfrmMDI main form.
 */
using WmuxDALIntefaces;

namespace WmuxDALIntefaces
{
    public interface IPtp2KStandAloneProvider
    {
        IUIManager UIManager { get; }
        IfrmMDI MainForm { get; }
    }
}
