/*
 * Callback through which a model returns one step's collected text and a success flag.
 */
namespace WmuxMVCInterfaces
{
    using System.Text;
    public interface IGetDiagnosticsModelAdapter
    {
        void ResponseData(StringBuilder p_strBuilder, int p_step, bool p_isSucceed);
    }
}
