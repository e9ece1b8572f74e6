/*
 * Exposes a display name paired with an integer value for an item.
 */
namespace WmuxCommonCS
{
    public interface DordeZaPortItem
    {
        string DisplayName { get; }
        int Value { get; }
    }
}
