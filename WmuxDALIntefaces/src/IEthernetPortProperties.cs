/*
 * Port properties: temperature, consumption and voltage, all as read-only strings.
 */
namespace WmuxDALIntefaces
{
    public interface IEthernetPortProperties
    {
        string Temperature { get; }

        string Consumption { get; }

        string Voltage { get; }

    }
}
