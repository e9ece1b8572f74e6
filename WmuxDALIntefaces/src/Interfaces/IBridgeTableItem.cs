/*
 * Row of a bridge table: read-only interface ID and MAC address, and an editable number, CpeName
 * and location.
 */
namespace WmuxDALIntefaces.Interfaces
{
    public interface IBridgeTableItem: ITableDataItem
    {
        int InterfaceId { get; }
        string MacAddress { get; }
        int Number { get; set; }
        string CpeName { get; set; }
        string Location { get; set; }
    }
}
