using System;
using System.Diagnostics;
using System.Reflection;

namespace WmuxCommonCS
{
    /// <summary>
    /// Base class for any singleton class
    /// </summary>
    /// <typeparam name="T"></typeparam>
    public class Singleton<T>
        where T : class, IDisposable
    {
        /// <summary>
        /// A lock object for the singleton process
        /// </summary>
        private static object m_lockObj = new object();

        /// <summary>
        /// A singleton instance that is to be created in runtime according to the client class
        /// </summary>
        private static T m_instance;

        /// <summary>
        /// A protected c'tor
        /// This is to avoid manual c'tor from the derived class
        /// </summary>
        protected Singleton()
        {
        }

        private static T CreateInstance()
        {
            ConstructorInfo ctor = typeof(T).GetConstructor(BindingFlags.Instance | BindingFlags.NonPublic,
                Type.DefaultBinder, Type.EmptyTypes, null);

            return (ctor != null) ? ctor.Invoke(null) as T : default(T);
        }

        /// <summary>
        /// This property returned the only instance that can exist fo a specific derived class
        /// </summary>
        public static T Instance
        {
            get
            {
                if (m_instance == null)
                {
                    lock (m_lockObj)
                    {
                        if (m_instance == null)
                            m_instance = CreateInstance();
                    }
                }
                return m_instance;
            }
        }

        /// <summary>
        /// public dispose method, used to execute user cleanup for accociated resources.
        /// </summary>
        public void Dispose()
        {
            // Dispose of unmanaged resources.
            Dispose(true);
            // Suppress finalization.
            GC.SuppressFinalize(this);
        }
        /// <summary>
        /// disposing method to be richlly overriden in inheriting classes
        /// </summary>
        protected virtual void Dispose(bool disposing)
        {
            try
            {
                if (disposing)
                    m_instance = default(T);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
