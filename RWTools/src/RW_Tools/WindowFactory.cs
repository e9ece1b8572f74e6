/*
 * Keeps a register of open windows keyed by WindowKey, built from the window type, a device id and
 * an identifier, so each combination has at most one window. A create request for a key already in
 * the register brings that window to the front instead of making a new one. New windows come from
 * the IoC container's providers, or are constructed directly, according to the requested type's
 * simple name. They are shown through IWindowManager and then registered. Other overloads only
 * find open windows, count them, close them, or drop an entry from the register.
 */
using System;
using System.Collections.Generic;
using Caliburn.Micro;
using RW_Tools.Dialogs.ViewModels;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Diagnostics;
using System.Linq;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.SwuAPI;

namespace RW_Tools
{
    public class WindowFactory : IWindowFactory
    {

        /// <summary>
        /// Owned by this factory; entries are added only when a window is created and removed by
        /// CloseWindow or CloseAllWindows.
        /// </summary>
        private readonly Dictionary<WindowKey, IMultiWindowItem> _windowsList =
            new Dictionary<WindowKey, IMultiWindowItem>();

        public WindowFactory()
        {

            Trace.WriteLine("$$$$$$$$$$$$$$$$ WindowFactory is initialized");
        }

        public IMultiWindowItem CreateOrShowWindow<T>(List<IDevice> deviceList, string identifier = null)
            where T : class, IMultiWindowItem
        {
            bool isNewOne;
            return CreateOrShowWindow<T>(deviceList, out isNewOne,   identifier);
        }

        public T CreateOrShowWindow<T>(List<IDevice> deviceList, out bool isNewOne, string identifier = null)
            where T : class, IMultiWindowItem
        {

            isNewOne = false;
            // The device id is fixed, so every device list maps to the same window for a given
            // type and identifier.
            const string deviceId = "device";
            identifier = identifier ?? string.Empty;

            var key = new WindowKey(typeof(T), deviceId, identifier);

            // The entry is then read with a freshly built key, so this relies on WindowKey
            // equality matching HaveSameProps.
            if (_windowsList.Keys.Any(item => item.HaveSameProps(typeof(T), deviceId, identifier)))
            {
                _windowsList[key].BringToFront(); return _windowsList[key] as T;
            }

            IMultiWindowItem windowRes = null;
            isNewOne = true;
            // Matching uses typeof(T).Name, so T must be exactly one of these interface or class
            // types; an unknown type returns null, registers nothing and leaves isNewOne true.
            switch (typeof(T).Name)
            {

                case nameof(ISwuMainWindow):
                    windowRes = IoC.Get<ISwuStandAloneProvider>().GetSwUpgradeMainScreen(key);
                    break;
                case nameof(PreferencesScreenViewModel):
                    windowRes = new PreferencesScreenViewModel(key);
                    break;
                case nameof(IBulkBackup):
                    windowRes = IoC.Get<ISwuStandAloneProvider>().GetBackupMainScreen(key);
                    break;
                case nameof(IRestoreStandalone):
                    // Restore is the only provider call given null rather than the window key.
                    windowRes = IoC.Get<ISwuStandAloneProvider>().GetRestoreMainScreen(null);
                    break;
                default:
                    return null;

            }


            IoC.Get<IWindowManager>().ShowWindow(windowRes);
            windowRes.BringToFront();
            // The duplicate check above keeps Add from throwing on an existing key.
            _windowsList.Add(key, windowRes);
            return windowRes as T;




        }


        /// <summary>
        /// Only finds a window; it never creates one. A device that is an ICpe is keyed by its
        /// CpeId, and any other device by "device".
        /// </summary>
        public IMultiWindowItem CreateOrShowWindow<T>(IDevice device, string identifier = null, object state = null)
            where T : class, IMultiWindowItem
        {

            var deviceId = device is ICpe ? (device as ICpe).CpeId.ToString() : "device";
            identifier = identifier ?? string.Empty;

            var key = new WindowKey(typeof(T), deviceId, identifier);

            if (_windowsList.Keys.Any(item => item.HaveSameProps(typeof(T), deviceId, identifier)))
            {
                _windowsList[key].BringToFront(); return _windowsList[key];
            }
            return null;
        }

        public bool IsWindowOpened<TWinType>(IDevice device, string identifier = null)
        {
            var deviceId = device is ICpe ? (device as ICpe).CpeId.ToString() : "device";

            // The identifier is not turned into an empty string here, unlike the create paths.
            return _windowsList.Keys.Any(item => item.HaveSameProps(typeof(TWinType), deviceId, identifier));
        }


        public int WindowCounter => _windowsList.Keys.Count;
        
        public void CloseAllWindows()
        {
            try
            {
                // TryClose runs on a copy of the keys. If it throws, the rest of the loop and the
                // Clear are skipped, and the error is logged.
                _windowsList.Keys.ToList().ForEach(a => { _windowsList[a].TryClose(); });
                _windowsList.Clear();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        /// <summary>
        /// Only removes the register entry and does not close the window. The logger buffer is
        /// flushed even when nothing was removed.
        /// </summary>
        public void CloseWindow(WindowKey capturedKey)
        {
            try
            {
                if (_windowsList.ContainsKey(capturedKey))
                {
                    
                    _windowsList.Remove(capturedKey);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
            ErrorLogger.EmptyTheBuffer();
        }
    }
}
