using System;
using System.Net;
using System.ComponentModel;


namespace WmuxCommonCS
{
    #region SBLControllerParams
    /// <summary>
    /// BL controller contructor Params - Contains  Objects IDs (2k,Generic AC,Generic AS,Proxy server, Mib compiler), 
    /// IPs,Community Strings, getMany/getBulk Parameters, ISynchronize object.
    /// </summary>
    [Serializable()]
    public struct SBLControllerParams
    {
        #region Objects ID
        /// <summary>
        /// Each object ID is a separate string. Unset IDs stay null.
        /// </summary>
        public string ObjectID2K;
        public string ObjectID;//Generic AC ObjectID 
        public string ObjectIDGSS;//Generic AS ObjectID 
        public string ObjectIdBts;//Generic AC ObjectID 
        public string ObjectIdCpe;//Generic AS ObjectID 
        public string ObjectIDISU;//Intelligent Satellite ObjectID 
        public string ObjectIDGSU;//Generic Satellite ObjectID 
        #endregion

        #region IPS
        public IPEndPoint ODUIPENDPoint;
        public IPEndPoint ProxyIPENDPoint;
        #endregion

        #region Community Strings
        /// <summary>
        /// The community strings travel inside the struct, including when it is serialized.
        /// </summary>
        public string ReadOnlyCommunity;
        public string ReadWriteCommunity;
        #endregion

        #region getMany / getBulk
        /// <summary>
        /// These four intervals control getMany/getBulk polling.
        /// </summary>
        public int ShortInterval;
        public int MediumInterval;
        public int LongInterval;
        public int BackgroundInterval;
        #endregion

        #region Others

        /// <summary>
        /// Binary serialization also serializes this reference, so the object assigned here must
        /// itself be serializable.
        /// </summary>
        public ISynchronizeInvoke SynchronizeObject;
        public string Prefix;
        public int ManagerPort;
        public int MaxNumberOfSNMPRetries;
        public int NumberOfSimultaneousPackets;

        #endregion
    } 
    #endregion
}
