/*
 * Factory contract that builds the application's windows and dialogs for a device and a window
 * key. These include the performance monitor, alarms, recent events, bridge table, configuration
 * upload, and the community and SNMP user editors.
 */
using System.Collections.Generic;
using System.Runtime.CompilerServices;
using System.Windows;
using Caliburn.Micro;
using LogoFX.Async;
using Newtonsoft.Json;
using WmuxCommonCS;
using WmuxDALIntefaces.DebugTools;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    using SiteSurveyor;
    using Fta.Data;
    public interface IPelveTroProvider
    {
        IMultiWindowItem GetPerfMonWindow(IDevice device, WindowKey key);        
        IMultiWindowItem GetActiveAlarmsWindow(IDevice device, WindowKey key);
        IMultiWindowItem GetRecentEventsWindow(IDevice device, WindowKey key);
        /// <summary>
        /// The two overloads differ in input: this one takes a key together with the caller's
        /// dictionary of windows, the next one a sector dialog.
        /// </summary>
        IMultiWindowItem GetWfHostWindow(WindowKey key, Dictionary<WindowKey, IMultiWindowItem> windowsList);
        IMultiWindowItem GetWfHostWindow(ISectorDialog swuMgr);
        IMultiWindowItem GetUploadMobilitySettingsViewModel(WindowKey key);
        IMultiWindowItem GetConfigurationUploadWindow(IDevice device, WindowKey key, IBackupConfiguration config);
        /// <summary>
        /// Generic over T with the parent passed as object, so the caller picks the screen type at
        /// compile time.
        /// </summary>
        IScreen GetMainScreenWindow<T>(object parent);
        ICommunityViewModel GetCommunityWindow(IDevice device, string currentRwCommunity);
        IEditSnmpUserViewModel GetEditSnmpUserWindow(IDevice device, string snmpPassword);
        IMultiWindowItem GetBridgeTableWindow(IDevice device, WindowKey key);
        /// <summary>
        /// Returns an ISectorDialog, the type that the GetWfHostWindow(ISectorDialog) overload
        /// takes.
        /// </summary>
        ISectorDialog GetOldSwuWindow(List<string> ips);
        IServiceFactory GetServiceFactory<T>();
    }

    /// <summary>
    /// The dialog that asks for a new read-write community (GetCommunityWindow).
    /// </summary>
    public interface ICommunityViewModel
    {
    }

    /// <summary>
    /// The dialog that edits the SNMPv3 user (GetEditSnmpUserWindow).
    /// </summary>
    public interface IEditSnmpUserViewModel
    {
    }
        
}
