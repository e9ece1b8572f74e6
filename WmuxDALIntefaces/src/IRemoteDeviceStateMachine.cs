namespace WmuxDALIntefaces
{
    /// <summary>
    /// The state machine of a remote unit (link and service states); its Manager is the remote device.
    /// </summary>
    public interface IRemoteDeviceStateMachine : IPassiveStateMachine
    {
    }
}
