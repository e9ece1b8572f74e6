/*
 * Lazily creates and caches one service instance per interface, keyed by the interface's simple
 * type name. The constructor registers a creator function for each supported name. Service<T> runs
 * that creator on the first request and returns the cached object afterwards. RemoveService and
 * RemoveAllServices dispose cached instances and drop them, so the next request builds a new one.
 */
using System;
using System.Collections.Generic;
using Caliburn.Micro;
using RW_ToolsDALImpl.Helpers;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;

namespace RW_ToolsDALImpl.Services
{
    public class SingletoneServiceFactoryTools : ISingletoneServiceFactory
    {
        private readonly Dictionary<string, ISingletoneService> _servicesDictionary;
        /// <summary>
        /// Keys are Type.Name without namespace, so the fully qualified IRestoreProvider entry is
        /// still keyed as "IRestoreProvider".
        /// </summary>
        private readonly Dictionary<string, Func<ISingletoneService>> _creator;


        public T Service<T>() where T : class, ISingletoneService
        {
            string keyName = typeof(T).Name;
            try
            {
                if (_servicesDictionary.ContainsKey(keyName))
                {
                    return (T)_servicesDictionary[keyName];
                }
                
                // A T with no registered creator throws KeyNotFoundException, which is logged; the
                // method then returns null.
                _servicesDictionary[keyName] = _creator[keyName]();
                return (T)_servicesDictionary[keyName];
            }
            catch (Exception x)
            {
                ErrorLogger.addToLog(x.Message, x.StackTrace);
                return default(T);
            }
        }

        public SingletoneServiceFactoryTools()
        {
            _servicesDictionary = new Dictionary<string, ISingletoneService>();
            // Creators run only on first request, so IToolAccess must be resolvable through IoC by
            // the time those services are first asked for.
            _creator = new Dictionary<string, Func<ISingletoneService>>
                                   {
                                       { typeof(ISoftwareUpgradeProvider).Name, () => IoC.Get<IToolAccess>().SwuProvider },
                                       { typeof(ICommunicationService).Name, () => new CommunicationService() },
                                       { typeof(IFtpLoggerService).Name, () => new FtpLoggerService() },
                                       {typeof (IApiHelper).Name, ()=> new ApiHelper()},
                         { typeof(WmuxDALIntefaces.Interfaces.SwuAPI.IRestoreProvider).Name, () => IoC.Get<IToolAccess>().RestoreProvider },
                                   };
        }
        
        public void RemoveService<T>() where T : ISingletoneService
        {
            string keyName = typeof (T).Name;
            if (_servicesDictionary.ContainsKey(keyName))
            {
                // Only the cached instance is removed; the creator stays, so a later Service<T>
                // call builds a fresh one.
                _servicesDictionary[keyName].Dispose();
                _servicesDictionary.Remove(keyName);
            }
        }

        public void RemoveAllServices()
        {
            if (_servicesDictionary != null && _servicesDictionary.Count > 0)
            {
                // Disposes every cached instance and then empties the cache. The creators are
                // kept, so any service can be requested again afterwards.
                _servicesDictionary.ForEach(service => service.Value.Dispose());
                _servicesDictionary.Clear();
            }
        }        
    }
}
