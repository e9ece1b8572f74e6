/*
 * Hands out service factories keyed by interface type name, building each on its first request and
 * caching it so later requests get the same instance.
 */
using System;
using System.Collections.Generic;
using WmuxDALIntefaces;

namespace RW_ToolsDALImpl.Services
{
    public class ServiceLocatorTools : IServiceLocator
    {
        private readonly Dictionary<string, IServiceFactory> _factoriesDictionary;

        /// <summary>
        /// Only ISingletoneServiceFactory is registered, so asking ServiceFactory for any other
        /// type throws KeyNotFoundException.
        /// </summary>
        private readonly Dictionary<string, Func<IServiceFactory>> _creator = new Dictionary<string, Func<IServiceFactory>>
        {
            //singlton service factory
            { typeof(ISingletoneServiceFactory).Name, () => new SingletoneServiceFactoryTools()},
        };

        public T ServiceFactory<T>() where T : class, IServiceFactory
        {
            var factoryName = typeof(T).Name;
            if (this._factoriesDictionary.ContainsKey(factoryName))
            {
                return this._factoriesDictionary[factoryName] as T;
            }

            // The creator runs once per name; the cached result serves every later call.
            this._factoriesDictionary[factoryName] = this._creator[factoryName]();
            return this._factoriesDictionary[factoryName] as T;
        }

        public ServiceLocatorTools()
        {
            this._factoriesDictionary = new Dictionary<string, IServiceFactory>();
        }
    }
}
