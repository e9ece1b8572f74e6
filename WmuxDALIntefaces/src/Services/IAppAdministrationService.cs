/*
 * Application-level requests as methods, with matching events for subscribers: log off with its
 * sender, maximize or restore the window, a detected disconnection, and HSU auto-configuration
 * with a name, an HSU ID and numOfTs.
 */
using System;

namespace WmuxDALIntefaces.Services
{
  public interface IAppAdministrationService : IServiceFactory
  {
    event Action<object> LogOffRequest;
    event Action<bool> MaximizeWindowRequest;
    event Action<string, int, int> HsuAutoConfigurationRequest;
    event Action OnDisconnectionDetected;
    void LogOff(object sender);
    void MaximizeWindow(bool isMaximize);
    void DisconnectionDetected();
    void HsuAutoConfigurationRequired(string name, int hsuId, int numOfTs);
  }
}
