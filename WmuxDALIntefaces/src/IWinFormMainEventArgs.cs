/*
 * Event arguments as four settable flags: title changed, status changed, close required, log-off
 * required.
 */
namespace WmuxDALIntefaces
{
    public interface IWinFormMainEventArgs
    {
        bool IsTitleChanged { get; set; }
        bool IsStatusChanged { get; set; }
        bool IsCloseRequired { get; set; }
        bool IsLogOffRequired { get; set; }
    }
}
