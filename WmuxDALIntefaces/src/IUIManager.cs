/*
 * Holds a settable IfrmMDI main form, RunMainForm with a first-time flag, ClearMonitor, and a
 * plain Dispose method outside IDisposable.
 */
namespace WmuxDALIntefaces
{
    public interface IUIManager
    {
        IfrmMDI MainForm { get; set; }

        void RunMainForm(bool firstTime);

        void ClearMonitor();

        void Dispose();
    }
}
