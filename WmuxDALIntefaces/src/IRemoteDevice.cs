/*
 * Remote device contract with four handlers for link and service on and off states, each taking an
 * untyped argument array, plus community setup and an update for when the connection goes off.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IRemoteStateDriven
    {
        void LinkOnStateRemoteAction(object[] args);
        void ServiceOffStateRemoteAction(object[] args);
        void ServiceOnStateRemoteAction(object[] args);
        void LinkOffStateRemoteAction(object[] args);
    }

    public interface IRemoteDevice : IDevice, IModel, IRemoteStateDriven
    {
        bool IsInitialized { get; }
        void SetRemoteCommunity();
        void UpdateRemoteStateOnConnectionOff();
    }
}
