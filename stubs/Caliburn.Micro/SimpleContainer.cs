// Stands in for Caliburn.Micro's SimpleContainer in the shape the parts call (handlers are
// Func<object>). The served Caliburn.Micro.Core's SimpleContainer does the work: singletons,
// per-request instances, constructor injection. Named registrations are kept in a container of their
// own: the served one adds an unnamed registration to a named entry of the same service registered
// before it, and an unnamed request then finds two handlers.
extern alias CaliburnCore;
using System;
using System.Collections.Generic;
using CoreContainer = CaliburnCore::Caliburn.Micro.SimpleContainer;

namespace Caliburn.Micro
{
    public class SimpleContainer
    {
        private readonly CoreContainer _container = new CoreContainer();
        private readonly CoreContainer _named = new CoreContainer();

        public SimpleContainer()
        {
            // Constructor parameters of type SimpleContainer get this wrapper, as with the original.
            _container.RegisterInstance(typeof(SimpleContainer), null, this);
        }

        public void RegisterInstance(Type service, string key, object implementation)
        {
            For(key).RegisterInstance(service, key, implementation);
        }

        public void RegisterPerRequest(Type service, string key, Type implementation)
        {
            For(key).RegisterPerRequest(service, key, implementation);
        }

        public void RegisterSingleton(Type service, string key, Type implementation)
        {
            For(key).RegisterSingleton(service, key, implementation);
        }

        public void RegisterHandler(Type service, string key, Func<object> handler)
        {
            For(key).RegisterHandler(service, key, c => handler());
        }

        public object GetInstance(Type service, string key)
        {
            return For(key).GetInstance(service, key);
        }

        private CoreContainer For(string key)
        {
            return string.IsNullOrEmpty(key) ? _container : _named;
        }

        public IEnumerable<object> GetAllInstances(Type service)
        {
            return _container.GetAllInstances(service, null);
        }

        public void BuildUp(object instance)
        {
            _container.BuildUp(instance);
        }
    }
}
