using System;
using System.Windows;
using System.Windows.Input;
using Caliburn.Micro;
using LogoFX.Infra;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces;
using WmuxDALIntefaces.RW_Tools;
using BraneRex;

namespace RW_Tools.Dialogs.ViewModels
{
    /// <summary>
    /// The tools' preferences window (WindowFactory opens it, one at a time): the output folders of
    /// the periodic logging, backups and KPI files, what the periodic run does, and where syslog
    /// messages go. They are edited in the running settings; OK saves them to the user's settings
    /// file, Cancel reads the saved ones back.
    /// </summary>
    public class PreferencesScreenViewModel : Screen, IMultiWindowItemWithEvents
    {
        private readonly WindowKey _key;

        public event Action OnClose;

        public PreferencesScreenViewModel(WindowKey key)
        {
            _key = key;
            Settings = IoC.Get<IRuntimeSettingsSnmpc>();
            DisplayName = "Preferences";
        }

        public IRuntimeSettingsSnmpc Settings { get; private set; }

        public ISyslogSettings Syslog
        {
            get { return Settings.SyslogSettings; }
        }

        public IPeriodicLoggingSettings PeriodicLogging
        {
            get { return Settings.PeriodicLoggingSettings; }
        }

        public IKpiSettings Kpi
        {
            get { return Settings.KpiSettings; }
        }

        public Action CloseItem { get; set; }

        public ICommand OkCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    var settings = Settings as RuntimeSettingsSnmpc;
                    if (settings != null)
                    {
                        settings.Save(RuntimeSettingsSnmpc.SettingsFile);
                    }
                    TryClose(true);
                });
            }
        }

        public ICommand CancelCommand
        {
            get
            {
                return ActionCommand.Do(() =>
                {
                    var settings = Settings as RuntimeSettingsSnmpc;
                    if (settings != null)
                    {
                        settings.ResetSettings();
                        settings.Load(RuntimeSettingsSnmpc.SettingsFile);
                    }
                    TryClose(false);
                });
            }
        }

        protected override void OnDeactivate(bool close)
        {
            base.OnDeactivate(close);
            if (!close)
            {
                return;
            }
            IoC.Get<IWindowFactory>().CloseWindow(_key);
            var handler = OnClose;
            if (handler != null)
            {
                handler();
            }
        }

        public void BringToFront()
        {
            var view = GetView() as Window;
            if (view != null)
            {
                view.Activate();
            }
        }
    }
}
