/*
 * Diagnostics view contract: the view is shown and disposed explicitly, wired to a view adapter,
 * and fed each step's text and success flag.
 */
namespace WmuxMVCInterfaces
{
    using WmuxCommonCS;
    using System.Text;
    public interface IGetDiagnosticsViewer
    {
        void View();
        void DisposeView();

        void ResponseDataArrived(StringBuilder p_strBuilder, int p_step, bool p_isSucceed);
        void SetController(IGetDiagnosticsViewAdapter p_controller);
    }
}
