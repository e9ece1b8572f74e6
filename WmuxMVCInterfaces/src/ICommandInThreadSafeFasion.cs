/*
 * Contract for an object that runs one parameterless command on request.
 */
namespace WmuxMVCInterfaces
{
    public interface ICommandInThreadSafeFasion
    {
        void ExecuteCommandInThreadSafeFasion();
    }
}
