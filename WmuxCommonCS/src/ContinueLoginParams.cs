/*
 * A value type holding one public flag, ReadOnly, which is false in a default instance.
 */
namespace WmuxCommonCS
{
    public struct ContinueLoginParams
    {
        public bool ReadOnly;
    }
}
