/*
 * Declares CleanUp and a Dispose method without inheriting IDisposable.
 */
namespace WmuxDALIntefaces
{
    public interface IPageDataHelper
    {
        void CleanUp();
        void Dispose();
    }
}
