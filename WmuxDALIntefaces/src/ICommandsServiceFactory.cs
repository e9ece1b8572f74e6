/*
 * Contract for a factory that builds a commands service for a device.
 */
namespace WmuxDALIntefaces
{
    public interface ICommandsServiceFactory: IServiceFactory
    {
        ICommandsService CreateInstance<T>(IDevice device) where T:  IDevice;
    }
}
