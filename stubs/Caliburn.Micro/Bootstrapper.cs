// Stands in for Caliburn.Micro's BootstrapperBase and Bootstrapper<TRootModel>: they hook the WPF
// Application's Startup, Exit and DispatcherUnhandledException, fill AssemblySource, point IoC at the
// bootstrapper's GetInstance/GetAllInstances/BuildUp, and Bootstrapper<TRootModel> shows the root
// view model in a window at start.
using System;
using System.Collections.Generic;
using System.Reflection;
using System.Windows;
using System.Windows.Threading;

namespace Caliburn.Micro
{
    public class BootstrapperBase
    {
        private readonly bool _useApplication;
        private bool _isInitialized;

        protected BootstrapperBase(bool useApplication = true)
        {
            _useApplication = useApplication;
        }

        protected Application Application { get; set; }

        /// <summary>Starts the framework once; later calls do nothing.</summary>
        public void Initialize()
        {
            if (_isInitialized)
                return;
            _isInitialized = true;

            Execute.InitializeWithDispatcher();
            if (_useApplication)
            {
                Application = Application.Current;
                if (Application != null)
                {
                    Application.Startup += OnStartup;
                    Application.Exit += OnExit;
                    Application.DispatcherUnhandledException += OnUnhandledException;
                }
            }
            StartRuntime();
        }

        protected virtual void StartRuntime()
        {
            AssemblySource.Instance.Clear();
            AssemblySource.Instance.AddRange(SelectAssemblies());

            IoC.GetInstance = GetInstance;
            IoC.GetAllInstances = GetAllInstances;
            IoC.BuildUp = BuildUp;

            Configure();
        }

        protected virtual void Configure()
        {
        }

        protected virtual IEnumerable<Assembly> SelectAssemblies()
        {
            return new[] { GetType().Assembly };
        }

        protected virtual object GetInstance(Type service, string key)
        {
            return Activator.CreateInstance(service);
        }

        protected virtual IEnumerable<object> GetAllInstances(Type service)
        {
            return new[] { Activator.CreateInstance(service) };
        }

        protected virtual void BuildUp(object instance)
        {
        }

        protected virtual void OnStartup(object sender, StartupEventArgs e)
        {
        }

        protected virtual void OnExit(object sender, EventArgs e)
        {
        }

        protected virtual void OnUnhandledException(object sender, DispatcherUnhandledExceptionEventArgs e)
        {
        }

        /// <summary>Shows the view model of the given type (from IoC) as the main window.</summary>
        protected void DisplayRootViewFor(Type viewModelType, IDictionary<string, object> settings = null)
        {
            // A null from IoC falls back to a new WindowManager in this stub; Caliburn.Micro uses
            // the IoC result as it is.
            var windowManager = IoC.Get<IWindowManager>() ?? new WindowManager();
            windowManager.ShowWindow(IoC.GetInstance(viewModelType, null), null, settings);
        }
    }

    public class Bootstrapper<TRootModel> : BootstrapperBase
    {
        public Bootstrapper(bool useApplication = true) : base(useApplication)
        {
            Initialize();
        }

        protected override void OnStartup(object sender, StartupEventArgs e)
        {
            DisplayRootViewFor(typeof(TRootModel));
        }
    }
}
