using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Threading;
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.RW_Tools;
using BraneRex;
using BraneRex.Shell.ViewModels;
using BrireNor;
using RW_ToolsDALImpl;
using RW_ToolsDALImpl.Services;
using ZalmeRio.Ftps;

namespace RW_Tools
{
    /// <summary>
    /// The tools program's composition root (App.xaml creates it as a resource): the container with
    /// the tools' settings (IRuntimeSettingsSnmpc, also as ISwuSettings), the tool access point and
    /// service locator (010), the window factory, the upgrade/backup/restore windows' provider (013),
    /// the FTPS server and the window manager. At start it copies the launch parameters of App into
    /// the settings and shows the shell; at exit it saves the settings.
    /// </summary>
    public class ShellBootstrapper : BootstrapperBase
    {
        private SimpleContainer _container;
        private readonly RuntimeSettingsSnmpc _settings = new RuntimeSettingsSnmpc();

        public ShellBootstrapper() : base(true)
        {
            Initialize();
        }

        protected override void Configure()
        {
            _settings.Load(RuntimeSettingsSnmpc.SettingsFile);

            _container = new SimpleContainer();
            _container.RegisterSingleton(typeof(IWindowManager), null, typeof(WindowManager));
            _container.RegisterSingleton(typeof(ShellViewModel), null, typeof(ShellViewModel));
            _container.RegisterInstance(typeof(IRuntimeSettingsSnmpc), null, _settings);
            _container.RegisterInstance(typeof(ISwuSettings), null, _settings);
            _container.RegisterSingleton(typeof(IToolAccess), null, typeof(ToolsAccessController));
            _container.RegisterSingleton(typeof(IServiceLocator), null, typeof(ServiceLocatorTools));
            _container.RegisterSingleton(typeof(IWindowFactory), null, typeof(WindowFactory));
            _container.RegisterSingleton(typeof(ISwuStandAloneProvider), null, typeof(SwuStandAloneProvider));
            _container.RegisterSingleton(typeof(FtpsServerWrapper), null, typeof(FtpsServerWrapper));
        }

        protected override IEnumerable<Assembly> SelectAssemblies()
        {
            // The windows' views are found beside their view models: this program, 013 and BraveRo.
            return new[] { GetType().Assembly, typeof(SwuStandAloneProvider).Assembly, typeof(BraveRo.Dialogs.ViewModels.MessageBoxViewModel).Assembly }.Distinct();
        }

        /// <summary>Unregistered services resolve to null, which the data layer checks for (IRuntimeSettings, IToolAccess).</summary>
        protected override object GetInstance(Type service, string key)
        {
            return _container.GetInstance(service, key);
        }

        protected override IEnumerable<object> GetAllInstances(Type service)
        {
            return _container.GetAllInstances(service);
        }

        protected override void BuildUp(object instance)
        {
            _container.BuildUp(instance);
        }

        protected override void OnStartup(object sender, StartupEventArgs e)
        {
            var app = Application as App;
            if (app != null)
            {
                _settings.ApiParams = app.ApiParams;
                _settings.UseDeviceCredentials = app.UseDeviceCredentials;
            }
            DisplayRootViewFor(typeof(ShellViewModel));
        }

        protected override void OnExit(object sender, EventArgs e)
        {
            ErrorLogger.EmptyTheBuffer();
            _settings.Save(RuntimeSettingsSnmpc.SettingsFile);
        }

        protected override void OnUnhandledException(object sender, DispatcherUnhandledExceptionEventArgs e)
        {
            e.Handled = true;
            ErrorLogger.addToLog(e.Exception.StackTrace, e.Exception.Message);
            ErrorLogger.EmptyTheBuffer();
        }
    }
}
