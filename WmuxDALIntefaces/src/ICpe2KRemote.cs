/*
 * Remote 2K CPE that adds only an initialization flag.
 */
namespace WmuxDALIntefaces
{
    public interface ICpe2KRemote: I2KDevice
    {
        bool IsInitialized { get; }
    }
}
