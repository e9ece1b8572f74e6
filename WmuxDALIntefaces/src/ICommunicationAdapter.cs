using System;
using System.Collections;
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Implements port selection by using the SNMP communication method.
    /// Let's say that we have a component which needs to communicate with the target, using SNMP.
    /// This component can ask for the communication adapter,which will take care of the communication
    /// with the target.
    /// It has all the necessary methods for talking with target, such as Set, Get, and more.
    /// For example, if that component needs to communicate with the IDU, it will ask for that adapter,
    /// and the adapter will redirect all the messages to the IDU.
    /// If the component needs to talk with the RAU, the adapter will redirect all the messages using
    /// the correct port.
    /// </summary>
    public interface ICommunicationAdapter
    {
        /// <summary>
        /// Raised with responses to asynchronous requests made by the business logic.
        /// </summary>
        event EventHandler<ResponseEventArgs> BLAsynchronizedResponse;

        /// <summary>
        /// Raised with asynchronous responses meant for the user interface.
        /// </summary>
        event EventHandler<ResponseEventArgs> AsynchResponseUI;

        /// <summary>
        /// Raised with asynchronous responses meant for the software upgrade process.
        /// </summary>
        event EventHandler<ResponseEventArgs> AsynchResponseSWU;

        /// <summary>
        /// Raised when the business logic reports a major communication failure.
        /// </summary>
        event EventHandler<MajorFailureEventArgs> BLMajorFailure;

        /// <summary>
        /// Raised when a request made for the user interface gets no response from the target.
        /// </summary>
        event EventHandler<NoResponseEventArgs> NoResponseUI;

        /// <summary>
        /// Raised when a software upgrade request gets no response from the target.
        /// </summary>
        event EventHandler<NoResponseEventArgs> NoResponseSWU;

        /// <summary>
        /// Raised when a business logic request gets no response from the target.
        /// </summary>
        event EventHandler<NoResponseEventArgs> BLNoResponse;

        /// <summary>
        /// Performs asynchronized operation Get with SNMP.
        /// </summary>
        int GetDataAsynch(SSNMPCommunication communicationVars);


        /// <summary>
        /// Performs asynchronized operation 'Set' with SNMP.
        /// </summary>
        void SetDataAsynch(SSNMPCommunication communicationVars);

        
        /// <summary>
        /// Performs asynchronized operation 'Set' of an array of bytes with SNMP.
        /// </summary>
        void SetDataBytesAsynch(SSNMPCommunication communicationVars);
        
        /// <summary>
        /// Returns each time a variable that changed in the target.
        /// </summary>
        /// <returns>Returns the SNMP variable that changed.</returns>
        bool GetMultiRequest(SSNMPMultiCommunication communicationVars);


        /// <summary>
        /// Changes the IP adress of the target, which will communicate with the component.
        /// </summary>
        void ChangeTarget(NMSParams p_NMSParams);

        /// <summary>
        /// Interval used for background polling of the target.
        /// </summary>
        int BackgroundInterval { get; set; }

        /// <summary>
        /// Project type of the target this adapter talks to.
        /// </summary>
        GlobalConsts.eProjectType ProjectType { get; set; }

        /// <summary>
        /// Default port used to reach the ODU.
        /// </summary>
        int ODUDefaultPort { get; }

        /// <summary>
        /// MIB services used to resolve SNMP variables.
        /// </summary>
        IMIBServices Mib { get; }

        /// <summary>
        /// True when the adapter may only read from the target.
        /// </summary>
        bool ReadOnlyMode { get; }

        /// <summary>
        /// IP address of the current target.
        /// </summary>
        string IpAddress { get; }

        /// <summary>
        /// Short polling interval, set apart from the background interval.
        /// </summary>
        int ShortInterval { get; set; }

        /// <summary>
        /// Number of retries before a request is reported as having no response.
        /// </summary>
        int MaxNumberOfRetries { set; get; }

        /// <summary>
        /// Number of SNMP packets that may be outstanding at the same time.
        /// </summary>
        int NumberOfSimultaneousPackets { get; set; }

        string ObjectID2K { get; }

        /// <summary>
        /// SNMP community used for set operations.
        /// </summary>
        string ReadWriteCommunity { get; set; }

        /// <summary>
        /// SNMP community used for get operations.
        /// </summary>
        string ReadOnlyCommunity { get; set; }

        /// <summary>
        /// SNMP community used for traps.
        /// </summary>
        string TrapCommunity { get; set; }

        /// <summary>
        /// Temporary read-only flag that can be switched at run time.
        /// </summary>
        bool TempReadOnly { get; set; }

        string Prefix { get; }

        /// <summary>
        /// Identifiers of the alarms known to this adapter.
        /// </summary>
        ArrayList AlarmsIDs { get; }

        string ProxyIPAddress { get; }

        /// <summary>
        /// Derives the project type from the object ID reported by the target.
        /// </summary>
        GlobalConsts.eProjectType GetMyProjectType(string objectId);

        void Dispose();

        /// <summary>
        /// Stops the multi-packet request that belongs to the given business logic.
        /// </summary>
        void StopMultiRequest(GlobalConsts.eBusinessLogicTypes eMultiPacketsRequests);       

        /// <summary>
        /// Controller parameters this adapter was created or last updated with.
        /// </summary>
        SBLControllerParams BLControllerParams { get; }

        /// <summary>
        /// Responsible for requesting a sub tree from a target, asynchronously. 
        /// The response will recieved by the "TableAsynchResponse" function.
        /// Requesting a sub tree is done by specifying the parent of a sub tree.
        /// </summary>
        void GetSubTreeAsynch(SSNMPCommunication communicationVars);


        /// <summary>
        /// When recieving a new response this event will be raised.
        /// It will check which business logic is waiting for the response and than directing it there.
        /// In case of a sub tree request, response will be a dictionary of dictionaries (sub tree).
        /// In case of a request of a single object, response will be a collection of key, value pairs.
        /// Response to periodic logging will use the multi packet request.
        /// </summary>
        event EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> TableAsynchResponse;

        /// <summary>
        /// Raised with the results of a multi-packet request.
        /// </summary>
        event EventHandler<ResponseTableEventArgs<Dictionary<int, SNMPVariables>>> MultiRequestsResponse;

        /// <summary>
        /// Raised as a multi-packet request makes progress.
        /// </summary>
        event EventHandler MultiReportProgress;

        /// <summary>
        /// Raised when a multi-packet request fails.
        /// </summary>
        event EventHandler MultiResponseFailureEvent;

        /// <summary>
        /// Releases the multi-packet request of the given business logic.
        /// </summary>
        void DisposeMultiRequest(GlobalConsts.eBusinessLogicTypes eMultiPacketsRequests);

        /// <summary>
        /// Synchronous set; the SNMP error status is returned instead of raising an event.
        /// </summary>
        GlobalConsts.ErrorStatusSNMP SetData(SSNMPCommunication communicationVars);

        /// <summary>
        /// Synchronous get; the values read come back through lVars, and the SNMP error status is
        /// returned.
        /// </summary>
        GlobalConsts.ErrorStatusSNMP GetData(List<string> lVariables, GlobalConsts.eCommunityType pCommunityType, GlobalConsts.eBusinessLogicTypes eUnknown, ref SNMPVariables lVars);

        /// <summary>
        /// Points the target's broadcast setting at the given write community.
        /// </summary>
        void SetBroadCastToTarget(string writeCommunity);

        /// <summary>
        /// Raised with the responses used for project detection.
        /// </summary>
        event EventHandler<ResponseEventArgs> DetectionResponse;

        /// <summary>
        /// Sets the new link password on the target with the given community; returns whether it
        /// succeeded.
        /// </summary>
        bool SetVariableOnTarget(GlobalConsts.eCommunityType mGeneralCommunityType, string lNewLinkPasswordValue);

        /// <summary>
        /// Replaces the controller parameters used for later requests.
        /// </summary>
        void UpdateControllerParams(SBLControllerParams blControllerParams);

        /// <summary>
        /// Retargets by IP address only; returns whether the change succeeded.
        /// </summary>
        bool ChangeTarget(string ipAddress);
    }
}
