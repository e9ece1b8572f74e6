// The project's bootstrapper base (PelveTroBootstrapper derives from it), on the Caliburn.Micro
// stand-in's BootstrapperBase: it builds the SimpleContainer (window manager, the root view model),
// hands the container to OnConfigure, resolves IoC from it, resolves the module assemblies that are
// loaded by name from ModulesPath when they are not beside the program, and shows the root view model
// as the main window at start.
using System;
using System.Collections.Generic;
using System.IO;
using System.Reflection;
using System.Windows;
using Caliburn.Micro;

namespace WmuxLogin
{
    public class SimpleBootstrapper<TRootModel> : BootstrapperBase where TRootModel : class
    {
        private SimpleContainer _container;

        public SimpleBootstrapper() : base(true)
        {
            AppDomain.CurrentDomain.AssemblyResolve += ResolveFromModulesPath;
            Initialize();
        }

        /// <summary>The folder searched for module assemblies (name.dll) that are not beside the program.</summary>
        public virtual string ModulesPath
        {
            get { return AppDomain.CurrentDomain.BaseDirectory; }
        }

        protected override void Configure()
        {
            _container = new SimpleContainer();
            _container.RegisterSingleton(typeof(IWindowManager), null, typeof(WindowManager));
            _container.RegisterSingleton(typeof(TRootModel), null, typeof(TRootModel));
            OnConfigure(_container);
        }

        protected virtual void OnConfigure(SimpleContainer container)
        {
        }

        protected override object GetInstance(Type service, string key)
        {
            var instance = _container.GetInstance(service, key);
            if (instance == null)
                throw new InvalidOperationException("Could not locate any instances of " + (key ?? service.Name) + ".");
            return instance;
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
            DisplayRootViewFor(typeof(TRootModel));
        }

        private Assembly ResolveFromModulesPath(object sender, ResolveEventArgs args)
        {
            try
            {
                var file = Path.Combine(ModulesPath ?? string.Empty, new AssemblyName(args.Name).Name + ".dll");
                return File.Exists(file) ? Assembly.LoadFrom(file) : null;
            }
            catch (Exception)
            {
                return null;
            }
        }
    }
}
