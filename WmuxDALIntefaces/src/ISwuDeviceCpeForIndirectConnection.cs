/*
 * Plain settable session id, name and IP strings; this is the value type stored in
 * ISwuDeviceBts.LinkHsusDict.
 */
namespace WmuxDALIntefaces
{
    public interface ISwuDeviceCpeForIndirectConnection
    {
        string SessionId { get; set; }
        string Name { get; set; }
        string Ip { get; set; }
    }
}
