/*
 * Retrieval contract that can poll a cancellation callback and returns text.
 */
namespace WmuxMVCInterfaces
{
    public delegate bool Cancelled(bool p_forceCancel);

    public interface ICollectData
    {
        string RetrieveData(Cancelled IsCancelled);
    }
}
