/*
 * Loads the imported MIB definitions once into a lazily created singleton and builds three lookup
 * tables from them: OID to name, OID to syntax, and name to OID. Each OID can first be moved under
 * a caller-given prefix, so lookups match the agent's own OID tree. The prefix passed to the first
 * successful GetInstance call is the one used; later calls get the same instance, whatever prefix
 * they pass. After construction the tables are only read, through GetName, GetOID and SyntaxByOID.
 */
using System;
using System.Threading;
using System.Collections.Generic;
using Dart.Snmp;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    /// <summary>
    /// This class is responsible for managing MIB definitions.
    /// </summary>
    public class MIBServices : IDisposable, IMIBServices
    {
        #region Members

        /// <summary>
        /// Stays null if construction throws, so GetInstance can return null.
        /// </summary>
        private static MIBServices m_Instance;

        /// <summary>
        /// Name to rewritten OID; when two nodes share a name, the first one imported keeps the
        /// entry.
        /// </summary>
        private Dictionary<string, string> m_variablesByName;
        /// <summary>
        /// Rewritten OID to node name; when two nodes map to the same OID, the first one imported
        /// wins, and m_syntaxByOID keeps that same node's syntax.
        /// </summary>
        private Dictionary<string, string> m_variablesByOID;
        private Dictionary<string, string> m_syntaxByOID;


        private MibNodes m_mainMibReflector;

        #endregion

        #region Constructor

        /// <summary>
        /// Initializes a new instance of the "MIBServices" class.
        /// </summary>
        /// <param name="p_prefix">The 'SnmpMng' network agent OID prefix.</param>
        private MIBServices(string p_prefix)
        {
            try
            {
                // Every table is filled from this imported node collection and sized to its count.
                m_mainMibReflector = new MibNodes();
                Mib.Import(m_mainMibReflector);

                m_variablesByName = new Dictionary<string, string>
                    (m_mainMibReflector.Count);

                m_variablesByOID = new Dictionary<string, string>
                    (m_mainMibReflector.Count);

                m_syntaxByOID = new Dictionary<string, string>
                    (m_mainMibReflector.Count);

                string oid;
                foreach (var mibNode in m_mainMibReflector.Values)
                {
                    oid = mibNode.Oid;
                    // An empty prefix, or one equal to the base enterprise OID, leaves OIDs
                    // unchanged. For example, prefix 1.3.6.1.4.1.9999 turns
                    // 1.3.6.1.4.1.4458.1000.1 into 1.3.6.1.4.1.9999.1000.1.
                    if (!p_prefix.Equals(string.Empty) && !p_prefix.Equals(@"1.3.6.1.4.1.4458"))
                    {
                        oid = oid.Replace(@"1.3.6.1.4.1.4458", p_prefix);
                    }
                    if (!m_variablesByOID.ContainsKey(oid))
                    {
                        m_variablesByOID.Add(oid, mibNode.Name);
                        m_syntaxByOID.Add(oid, mibNode.Syntax);
                    }
                    if (!m_variablesByName.ContainsKey(mibNode.Name))
                    {
                        m_variablesByName.Add(mibNode.Name, oid);
                    }
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                // Rethrown after logging, so GetInstance receives it, logs it again and returns
                // the still-null instance.
                throw;
            }
        }

        #endregion

        #region Public Methods

        /// <summary>
        /// Gets the singleton instance of the "MIBServices" class.
        /// </summary>
        /// <param name="p_prefix">The 'SnmpMng' network agent OID prefix.</param>
        /// <returns>
        /// The singleton instance of the "MIBServices" class.
        /// </returns>
        public static MIBServices GetInstance(string p_prefix)
        {
            try
            {
                if (m_Instance == null)
                {
                    // Each call creates its own unnamed mutex, so the second null check runs under
                    // a mutex that no other caller shares.
                    Mutex mutex = new Mutex();
                    mutex.WaitOne();
                    if (m_Instance == null)
                    {
                        m_Instance = new MIBServices(p_prefix);
                    }
                    mutex.Close();
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            return m_Instance;
        }

        /// <summary>
        /// Gets the name according to the OID.
        /// </summary>
        /// <param name="oid">The variable OID.</param>
        public string GetName(string oid)
        {
            try
            {
                if (m_variablesByOID.ContainsKey(oid))
                {
                    return Convert.ToString(m_variablesByOID[oid]);
                }
                else
                {
                    // A single fallback: it drops only the last OID segment, so an instance suffix
                    // like .0 is matched to its base node. An OID with no dot makes Substring
                    // throw; the catch below turns that into an empty result.
                    int index = oid.LastIndexOf(".");
                    oid = oid.Substring(0, index);
                    if (m_variablesByOID.ContainsKey(oid))
                    {
                        return Convert.ToString(m_variablesByOID[oid]);
                    }
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            // Empty string means no match, or that a lookup threw, for example on a null OID.
            return string.Empty;
        }

        /// <summary>
        /// Gets the OID according to the name.
        /// </summary>
        /// <param name="name">The variable name.</param>
        public string GetOID(string name)
        {
            try
            {
                if (m_variablesByName.ContainsKey(name))
                {
                    return Convert.ToString(m_variablesByName[name]);
                }
            }
            catch (Exception exc)
            {
                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            return string.Empty;
        }

        #endregion

        #region public properties
        /// <summary>
        /// Gets the instance of the variables' and traps' dictionary.
        /// </summary>
        public Dictionary<string, MibTrap> TrapMessages
        {
            get { return m_mainMibReflector.Traps; }
        }

        public string SyntaxByOID(string p_oid)
        {
            //reading only w/o modifications from different threads
            string syntax = String.Empty;
            // For an unknown OID, TryGetValue sets syntax to null, so callers get null rather than
            // an empty string.
            m_syntaxByOID.TryGetValue(p_oid, out syntax);
            return syntax;
        }


        public MibNodes MibReflector
        {
            get { return m_mainMibReflector; }
        }
        #endregion

        #region IDisposable implementation

        /// <summary>
        /// Nothing to release; the tables live as long as the singleton.
        /// </summary>
        public void Dispose()
        {
        }

        #endregion
    }
}
