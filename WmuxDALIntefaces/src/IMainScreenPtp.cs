/*
 * Holds a settable IfrmMDI main form and a read-only CanBeClosed flag.
 */
namespace WmuxDALIntefaces
{
    public interface IMainScreenPtp
    {
        IfrmMDI MainForm { get; set; }

        bool CanBeClosed { get; }
    }
}
