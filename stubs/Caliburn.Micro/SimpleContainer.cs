// Stands in for Caliburn.Micro's SimpleContainer in the shape the parts call (handlers are
// Func<object>). The served Caliburn.Micro.Core's SimpleContainer does the work: singletons,
// per-request instances, constructor injection. An unnamed registration is kept under the empty key:
// the served container would add it to a named entry of the same service registered before it, while
// an unnamed request (and constructor injection) takes the entry with no name first.
extern alias CaliburnCore;
using System;
using System.Collections.Generic;
using CoreContainer = CaliburnCore::Caliburn.Micro.SimpleContainer;

namespace Caliburn.Micro
{
    public class SimpleContainer
    {
        private readonly CoreContainer _container = new CoreContainer();

        public SimpleContainer()
        {
            // Constructor parameters of type SimpleContainer get this wrapper, as with the original.
            _container.RegisterInstance(typeof(SimpleContainer), null, this);
        }

        public void RegisterInstance(Type service, string key, object implementation)
        {
            _container.RegisterInstance(service, key ?? string.Empty, implementation);
        }

        public void RegisterPerRequest(Type service, string key, Type implementation)
        {
            _container.RegisterPerRequest(service, key ?? string.Empty, implementation);
        }

        public void RegisterSingleton(Type service, string key, Type implementation)
        {
            _container.RegisterSingleton(service, key ?? string.Empty, implementation);
        }

        public void RegisterHandler(Type service, string key, Func<object> handler)
        {
            _container.RegisterHandler(service, key ?? string.Empty, c => handler());
        }

        public object GetInstance(Type service, string key)
        {
            return _container.GetInstance(service, key);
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
