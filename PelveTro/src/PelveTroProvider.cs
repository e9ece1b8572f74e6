using System.Collections.Generic;
using LogoFX.ViewModels;


// Using statements
using System;
using System.Windows.Forms;
using System.Reflection.Emit;
using WmuxBusinessLogic;
using Caliburn.Micro;
using System.Threading;
using Telerik.Windows.Controls;
using System.Windows.Threading;
using System.Windows;
using System.Windows.Media.Animation;
using System.Timers;

using System.Net.NetworkInformation;
using WmuxCommonCS;
using WmuxDALImpl;
using WmuxDALIntefaces;
using PelveTro.Dialogs.ViewModels;
using BrireNor.WinForm;
using PelveTro.Extensions;
using PelveTro.Shell.ViewModels;
using BraveRo.Dialogs.ViewModels.ConfigurationRestore;

namespace PelveTro
{
    /// <summary>
    /// Factory for the shell's device windows and screens. Every call builds a new view model;
    /// nothing is cached or reused.
    /// </summary>
    public class PelveTroProvider : IPelveTroProvider
    {
        private IRuntimeSettings _settings;
        
        public PelveTroProvider()
        {
            // Settings are resolved once here and read by GetOldSwuWindow. GetWfHostWindow
            // resolves them from IoC again on each call instead.
            _settings = IoC.Get<IRuntimeSettings>();
        } 

        /// <summary>
        /// Gets the Performance Monitor window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="key"> Current window key </param>
        /// <returns></returns>
        public IMultiWindowItem GetPerfMonWindow(IDevice device, WindowKey key)
        {
            return new PerformanceViewModel(device, key);
        }

        /// <summary>
        /// Gets the Active Alarms window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="key"> Current window key </param>
        /// <returns></returns>
        public IMultiWindowItem GetActiveAlarmsWindow(IDevice device, WindowKey key)
        {
            return new ActiveAlarmsViewModel(device, key);
        }

        /// <summary>
        /// Gets the Recent Events window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="key"> Current window key </param>
        /// <returns></returns>
        public IMultiWindowItem GetRecentEventsWindow(IDevice device, WindowKey key)
        {
            return new RecentEventsViewModel(device, key);
        }

        /// <summary>
        /// Gets the Bridge Table window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="key"> Current window key </param>
        /// <returns></returns>
        public IMultiWindowItem GetBridgeTableWindow(IDevice device, WindowKey key)
        {
            return new BridgeTableViewModel(device, key);
        }

       
        /// <summary>
        /// Gets the WinForm window
        /// </summary>
        /// <param name="key"> Current window key </param>
        /// <param name="windowsList"> List of open windows </param>
        /// <returns></returns>
        public IMultiWindowItem GetWfHostWindow(WindowKey key, Dictionary<WindowKey, IMultiWindowItem> windowsList)
        {
            // The upgrade form is wrapped in a host view model together with a close callback. The
            // callback closes the window stored under this key and removes it from the caller's
            // open-window dictionary.
            var form = new WFHostScreenViewModel((ISectorDialog)new frmSoftwareUpgradeMain
            {
                // The device list for upgrade is taken from the data layer once, when the window
                // is built. It is not refreshed afterwards.
                BL_CLAdapter = IoC.Get<IDataAccess>().BLCLAdapter,
                WmuxCompany = IoC.Get<IRuntimeSettings>().CompanyName,
                SeltaVelName = IoC.Get<IRuntimeSettings>().ManagerName,
                LocalRoCommunity = IoC.Get<IRuntimeSettings>().ReadOnlyCommunity,
                LocalRwCommunity = IoC.Get<IRuntimeSettings>().ReadWriteCommunity,
                DevicesForSwu = IoC.Get<IDataAccess>().DataLayer.GetDevicesForSWU(),
                MpTrapCollection = IoC.Get<IDataAccess>().MpTrapCatcherManager,
                SwuSnmpVersion = IoC.Get<IRuntimeSettings>().LoginSnmpVersion
            }, () =>
            {
                var capKey = key;
                // The close is dispatched to the UI thread, while the dictionary entry is removed
                // on the calling thread. The key must still be present in windowsList when the
                // close runs.
                Dispatch.OnUiThread(()=>windowsList[capKey].TryClose());
                windowsList.Remove(capKey);
            }
           );
            return form;
        }
        /// <summary>
        /// Gets window with a custom SWU Manager (WPF version)
        /// </summary>
        /// <param name="swuMgr"> Given SWU Manager </param>
        /// <returns> </returns>
        public IMultiWindowItem GetWfHostWindow(ISectorDialog swuMgr)
        {
            // This overload wraps a manager supplied by the caller and passes no close callback.
            // Removing the window from any open-window list is left to the caller.
            return new WFHostScreenViewModel(swuMgr);
        }

        /// <summary>
        /// Gets the MW settings upload window
        /// </summary>
        /// <param name="key"> Current window key </param>
        /// <returns></returns>
        public IMultiWindowItem GetUploadMobilitySettingsViewModel(WindowKey key)
        {
            return new UploadMobilitySettingsViewModel(key);
        }

        /// <summary>
        /// Gets configuration restore window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="key"> Current window key </param>
        /// <param name="config"> Selected configuration for restore </param>
        /// <returns></returns>
        public IMultiWindowItem GetConfigurationUploadWindow(IDevice device, WindowKey key, IBackupConfiguration config)
        {
            return new ConfigurationRestoreViewModel(device, key, config);
        }

        /// <summary>
        /// Gets the main screen window
        /// </summary>
        /// <typeparam name="T"> Type of interface </typeparam>
        /// <param name="parent"> Parent object </param>
        /// <returns></returns>
        public IScreen GetMainScreenWindow<T>(object parent)
        {
            // get the type string
            var typeStr = typeof(T).Name;

            // PTMP Sector
            if (typeStr.Equals(typeof(IMainScreenPtMp).Name))
            {
                // Matching is by the simple type name only, so the namespace is ignored and the
                // first branch with an equal name wins. The caller becomes the screen's Parent.
                return new MainScreenSectorViewModel { Parent = parent };
            }
            
            // PTMP Direct
            if (typeStr.Equals(typeof(IMainScreenPtMpDirect).Name))
            {
                return new MainCpeDirectScreenViewModel { Parent = parent };
            }   

            // PTP
            if (typeStr.Equals(typeof(IPointToPointScreenView).Name))
            {
                return new PointToPointScreenViewModel { Parent = parent };
            } 
            
            // Old PTP
            if (typeStr.Equals(typeof(IMainScreenPtp).Name))
            {
                return new OldMainScreenViewModel { Parent = parent };
            } 

            // PTMP Synchro
            if (typeStr.Equals(typeof(IMainScreenSync).Name))
            {
                return new MainScreenSyncViewModel { Parent = parent };
            }

            // Any other T gives null, and callers have to handle it.
            return null;
        }
        
        /// <summary>
        /// Gets the Community window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="currentRwCommunity"> Current Read-Write community </param>
        /// <returns></returns>
        public ICommunityViewModel GetCommunityWindow(IDevice device, string currentRwCommunity)
        {
            // The object initializer sets CurrentRWCommunity after the constructor has run, so the
            // constructor cannot see that value.
            var window = new CommunityViewModel(device)
            {
                CurrentRWCommunity = currentRwCommunity
            };
            return window;
        }

        /// <summary>
        /// Gets the Edit SNMP user window
        /// </summary>
        /// <param name="device"> Given device </param>
        /// <param name="snmpPassword"> Current SNMP user password </param>
        /// <returns></returns>
        public IEditSnmpUserViewModel GetEditSnmpUserWindow(IDevice device, string snmpPassword)
        {
           return new EditSnmpUserViewModel(device, snmpPassword);
        }
        
        /// <summary>
        /// Gets the SWU manager window
        /// </summary>
        /// <param name="ips"> List of selected devices for SWU </param>
        /// <returns></returns>
        public ISectorDialog GetOldSwuWindow(List<string> ips)
        {
            // This builds a new communication adapter from the shared adapter's controller
            // parameters and project type instead of reusing the shared one. Unlike
            // GetWfHostWindow, the device list comes from the caller and MpTrapCollection is not
            // set.
            return new frmSoftwareUpgradeMain
            {
                BL_CLAdapter = IoC.Get<IDataAccess>().CreateCommunicationAdapter(IoC.Get<IDataAccess>().BLCLAdapter.BLControllerParams,
                            IoC.Get<IDataAccess>().BLCLAdapter.ProjectType,true),
                WmuxCompany = _settings.CompanyName,
                SeltaVelName = _settings.ManagerName,
                LocalRoCommunity = _settings.ReadOnlyCommunity,
                LocalRwCommunity = _settings.ReadWriteCommunity,
                DevicesForSwu = ips,
                SwuSnmpVersion = _settings.LoginSnmpVersion
            };
            
        }

        /// <summary>
        /// Gets the command service factory
        /// </summary>
        /// <typeparam name="T"> Type of given interface </typeparam>
        /// <returns></returns>
        public IServiceFactory GetServiceFactory<T>()
        {
            // get the type string
            var typeStr = typeof(T).Name;

            // Commands
            if (typeStr.Equals(typeof(ICommandsServiceFactory).Name))
            {
                // Uses the same name-only matching as GetMainScreenWindow.
                return new CommandsServiceFactory();                
            } 
            
            // Singletone Service
            if (typeStr.Equals(typeof(ISingletoneServiceFactory).Name))
            {
                return new SingletoneServiceFactory();
            } 

            // Any other T gives null.
            return null;
        }
    }


}
