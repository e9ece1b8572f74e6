/*
 * Classifies an SNMP sysObjectId string into a project type and builds business-layer service
 * objects for derived data-access classes. The constructor fetches a MIB prefix once per instance.
 * CreateBlService puts that prefix into the controller parameters, and GetMyProjectType uses it as
 * its last fallback match. Derived classes supply the SNMP communication adapter through the
 * abstract GetSnmpCommunicationAdapter, which CreateBlService calls each time it runs.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALCommon
{
    public abstract class DataAccessBase 
    {
        /// <summary>
        /// Set once in the constructor; read by CreateBlService and by the final PT_SEC check in
        /// GetMyProjectType.
        /// </summary>
        protected string _prefix;
        /// <summary>
        /// Marker substrings searched for in sysObjectId; GetMyProjectType pairs each one with a
        /// numeric OID fragment as an alternative match.
        /// </summary>
        private const string JALNOVIA1 = "odu2K";
        private const string GSS = "oduGSU";
        private const string HBS = "oduHBS";
        private const string HSU = "oduHSU";
        private const string ISU = "hssISU";
        private const string GSU = "hssGSU";
        protected string _objectID;
        protected string _objectID2K;
        protected string _objectIDGSS;
        protected string _objectIdBts;
        protected string _objectIdCpe;
        protected string _objectIdSav;
        protected string _objectIdAp;
        
       
        #region Protected Methods

        protected DataAccessBase()
        { 
            _prefix = GlobalMethods.RetrieveMibPrefix(GlobalConsts.LanmeraCompany);
        }

        protected CBLService CreateBlService()
        {
            // Both communities are empty and no synchronization object is passed, so the only
            // value taken from this instance is the prefix.
            var blParams = new SBLControllerParams()
            {
                ReadOnlyCommunity = string.Empty,
                ReadWriteCommunity = string.Empty,
                SynchronizeObject = null,
                Prefix = _prefix
            };
            // Each call builds a fresh adapter and a fresh CBLService; nothing is cached between
            // calls.
            return new CBLService(GetSnmpCommunicationAdapter(blParams));
        }

        protected abstract ICommunicationAdapter GetSnmpCommunicationAdapter(SBLControllerParams blParams);

        #endregion Protected Methods

        #region Public Methods

        public GlobalConsts.eProjectType GetMyProjectType(string sysObjectId)
        {
            try
            {
                // A null id returns PT_NA directly, without logging.
                if (sysObjectId == null) return GlobalConsts.eProjectType.PT_NA;

                // Checks run top to bottom and the first match wins, so an id containing ".20.3.1"
                // is PT_HALO2K even if a later rule would also match; Contains tests anywhere in
                // the string, EndsWith only the tail.
                if (sysObjectId.IndexOf(JALNOVIA1, StringComparison.Ordinal) != -1 || sysObjectId.Contains(".20.3.1"))
                    return GlobalConsts.eProjectType.PT_HALO2K;

                if (sysObjectId.IndexOf(GSS, StringComparison.Ordinal) != -1 || sysObjectId.EndsWith(".20.4.1.2"))
                    return GlobalConsts.eProjectType.PT_NEPTUNE;

                if (sysObjectId.IndexOf(HBS, StringComparison.Ordinal) != -1 || sysObjectId.Contains(".20.5.1"))
                    return GlobalConsts.eProjectType.PT_ORION;

                if (sysObjectId.IndexOf(HSU, StringComparison.Ordinal) != -1 || sysObjectId.Contains(".20.6.1"))
                    return GlobalConsts.eProjectType.PT_VENUS;

                

                // Example: an id ending in ".20.4.2.2" misses the ".20.4.1.2" tail test above and,
                // with no marker substrings, lands here as PT_URANUS_3K.
                if (sysObjectId.IndexOf(GSU, StringComparison.Ordinal) != -1 || sysObjectId.EndsWith(".20.4.2.2"))
                    return GlobalConsts.eProjectType.PT_URANUS_3K;

                if (sysObjectId.IndexOf(ISU, StringComparison.Ordinal) != -1 || sysObjectId.EndsWith(".20.4.2.1"))
                    return GlobalConsts.eProjectType.PT_URANUS;
                
                // Reached only when no product rule matched; if _prefix is null, IndexOf throws
                // ArgumentNullException, which the catch turns into PT_NA.
                if (sysObjectId.IndexOf(_prefix, StringComparison.Ordinal) != -1)
                    return GlobalConsts.eProjectType.PT_SEC;
                
                return GlobalConsts.eProjectType.PT_NA;
            }
            catch (Exception ex)
            {
                // Any exception is logged with its stack trace and message, and the method reports
                // PT_NA instead of rethrowing.
                ErrorLogger.addToLog(ex.StackTrace,ex.Message);
                return GlobalConsts.eProjectType.PT_NA;
            }
        }

        #endregion Public Methods
    }   
}
