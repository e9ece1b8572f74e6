/*
 * Abstract base view model for a device. It exposes lazily created map data, the runtime settings,
 * and four commands: performance monitor, active alarms, recent events and reset. Each command is
 * enabled by an availability check on the model, and its action opens a window through
 * IWindowFactory, shows a message box, or resets the device. Under a PTP data layer, active alarms
 * and recent events are blocked with an upgrade message when the local and remote agent versions
 * fall on opposite sides of 3210.
 */
using System.Windows;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using LogoFX.ViewModels;
using PelveTro.Dialogs.ViewModels;
using BraveRo.Dialogs.ViewModels;
using System.Windows.Input;
using Caliburn.Micro;
using System;
using System.Collections.Generic;

namespace PelveTro.MainScreen.ViewModels
{
    public abstract class DeviceViewModel<T> : ObjectViewModel<T> where T : class, IDevice
    {
        protected IMapItemChild m_mapData;
        /// <summary>
        /// Static in a generic class, so each closed DeviceViewModel&lt;T&gt; type has its own
        /// creator and each must be set separately.
        /// </summary>
        public static Func<IDevice, IMapItemChild> MapDataCreator;

        public IMapItemChild MapData
        {
            get
            {
                // Created on the first read, and only when a creator is set; otherwise null is
                // returned and creation is tried again on the next read.
                if (m_mapData == null && MapDataCreator != null)
                {
                    m_mapData = MapDataCreator.Invoke(Model as IDevice);
                }
                return m_mapData;
            }
            set
            {
                m_mapData = value;
                NotifyOfPropertyChange(() => MapData);
            }
        }

        protected IRuntimeSettings m_settings;
        protected ICommandsService m_commandsService;
        

        public IRuntimeSettings RuntimeSettings { get { return m_settings; } }

        protected DeviceViewModel(T device) : base(device)
        {
            m_settings = IoC.Get<IRuntimeSettings>();
        }

		/// <summary>
		/// Each read of a command property builds a new ActionCommand.
		/// </summary>
		public ICommand PerformanceMonitorCommand { get { return ActionCommand.When(IsPerfMonAvailable).Do(ShowPerfMonWindow); } }

        public ICommand ActiveAlarmsCommand { get { return ActionCommand.When(IsActiveAlarmsAvailable).Do(ShowActiveAlarmsWindow); } }

        public ICommand RecentEventsCommand { get { return ActionCommand.When(() => Model != null && Model.IsAccessible).Do(ShowRecentEventsWindow); } }

        public ICommand ResetCommand { get { return ActionCommand.When(() => IsResetAvailable(eReadOnlyStates.All)).Do(ResetDevice); } }

        private bool IsPerfMonAvailable()
		{
		    // Devices that are not BTS need only a model, while a BTS must also be accessible.
		    return Model != null && (!(Model is IBts) || (Model as IBts).IsAccessible);
		}

        protected virtual bool IsActiveAlarmsAvailable()
		{
            return Model != null && Model.IsAccessible;
		}

        protected virtual bool IsResetAvailable(eReadOnlyStates st)
        {
            // Allowed only when none of the read-only flags in st are set; ResetCommand passes
            // All, so any read-only flag blocks reset.
            return Model != null && Model.IsAccessible && (Model.ReadOnlyModeState & st) == eReadOnlyStates.None;
        }

        private void ShowPerfMonWindow()
		{
			if (Model.Support.PmSupported)
                IoC.Get<IWindowFactory>().CreateOrShowWindow<PerformanceViewModel>(Model as IDevice);
			else  // not Supported 
				MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName, MessageBoxButton.OK);
		}

        private void ShowActiveAlarmsWindow()
        {
            if (IoC.Get<IDataAccess>().DataLayer is IPtpDataLayer)
            {
                IDevice localDevice = IoC.Get<IDataAccess>().DataLayer.LocalDevice;
                if (localDevice is IBtsPtp || localDevice is ICpePtp)
                {
                    // Example: local 3300 with remote 3100 is blocked, while both at or above
                    // 3210, or both below, go on. This check applies only when the local device is
                    // a PTP BTS or CPE.
                    if (localDevice.Support.AgentVersion >= 3210 && Model.Support.AgentVersion < 3210
                       || Model.Support.AgentVersion >= 3210 && localDevice.Support.AgentVersion < 3210)
                    {
                        MessageBoxViewModel.Show(GlobalResource.RequiresSoftwareUpgradePtp, "Info", MessageBoxButton.OKCancel);
                        return;
                    }
                }
            }
            

            // Even after the version check passes, the window opens only when the model reports
            // VlanSuppoted.
            if (Model.Support.VlanSuppoted)
                IoC.Get<IWindowFactory>().CreateOrShowWindow<ActiveAlarmsViewModel>(Model as IDevice);
            else  // not Supported 
                MessageBoxViewModel.Show(GlobalResource.genTxt_FeatureNotSupported, m_settings.ManagerName, MessageBoxButton.OK);
        }

        private void ShowRecentEventsWindow()
        {
            if (IoC.Get<IDataAccess>().DataLayer is IPtpDataLayer)
            {
                IDevice localDevice = IoC.Get<IDataAccess>().DataLayer.LocalDevice;
                // Unlike active alarms, this check applies whatever the type of the local device.
                if (localDevice.Support.AgentVersion >= 3210 && Model.Support.AgentVersion < 3210
                    || Model.Support.AgentVersion >= 3210 && localDevice.Support.AgentVersion < 3210)
                {
                    MessageBoxViewModel.Show(GlobalResource.RequiresSoftwareUpgradePtp, "Info", MessageBoxButton.OKCancel);
                    return;
                }
            }
            IoC.Get<IWindowFactory>().CreateOrShowWindow<RecentEventsViewModel>(Model as IDevice);
        }

        private void ResetDevice()
        {
            // The question names the device, or the word device when the name is empty, and the
            // reset is sent for this single model only when the user answers Yes.
            if (MessageBoxViewModel.Show(string.Format("{0} {1}?", GlobalResource.genMsg_WmuxRUSure, string.IsNullOrEmpty(Model.Name) ? "device" : Model.Name),
                m_settings.ManagerName, MessageBoxButton.YesNo, MessageBoxImage.Question) == MessageBoxResult.Yes) IoC.Get<IDataAccess>().DataLayer.ResetDevice(new List<IDevice> { Model }, null);
        }
    }
}
