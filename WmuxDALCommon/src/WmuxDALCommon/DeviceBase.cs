/*
 * Models a device that is read and written through an IBLService message service, with derived
 * classes supplying the attribute tables and the parsing of replies. GetDataRequest lets only one
 * read run at a time: while _isSnmpBusy is set, new calls wait in m_requestQueue, and the
 * completion of each read takes the next one off the queue and runs it. InternalGetDataRequest
 * listens on UIResponseArrived and has GetDataRequestSwitch enqueue query stages built by
 * BuildVariablesList from _queries. It counts replies down to zero, then posts a single callback
 * to the caller's synchronization context. Writes are gathered in m_dirtyAttributes by the
 * SetAttributeData and InsertAttributeData methods, then sent as one batch that waits for
 * UISetResponseArrived. Replies land in Results and are read back with the TryExtract helpers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Globalization;
using System.Linq;
using System.Threading;
using System.Windows.Threading;
using LogoFX.Async;
using LogoFX.Data;
using WmuxCommonCS;
using WmuxDALIntefaces;
using Action = System.Action;

namespace WmuxDALCommon
{
    /// <summary>
    /// Derived classes provide IsAccessible, the response objects and the query tables, and
    /// override the virtual hooks that are empty here to add recovery, session filtering and
    /// parsing.
    /// </summary>
    public abstract class DeviceBase : Model
    {
        #region Data memebers

        /// <summary>
        /// Maps each query stage to its attributes, keyed by attribute name. The constructor leaves
        /// it empty, and BuildVariablesList returns nothing for a stage until a derived class has
        /// added entries.
        /// </summary>
        protected Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>> _queries;

        /// <summary>
        /// Community sent with every get query from InsertQueryToQueue, and the default community
        /// for SetDataRequest and SetHexDataRequest.
        /// </summary>
        protected GlobalConsts.eCommunityType m_communityType;
        protected IBLService m_service;
        /// <summary>
        /// Holds GetDataRequest calls that arrive while a read is running. The completion of each
        /// read takes them off in FIFO order, and the locked accesses go through m_lock.
        /// </summary>
        protected Queue<RequestItem> m_requestQueue;
        /// <summary>
        /// Pending write items in the order they will be sent. SetDataRequest empties the list once
        /// the batch has been handed to the service.
        /// </summary>
        protected List<CObjItem> m_dirtyAttributes;
        protected IPassiveStateMachine m_stateMachine;
        protected ProductData m_productObj;
        protected Support m_support;
        /// <summary>
        /// Set when a read is dispatched, or when CheckForRecovery reports recovery. Cleared in the
        /// completion callback after the next queued item has been taken and before it is reissued.
        /// </summary>
        protected bool _isSnmpBusy;
        /// <summary>
        /// Set by InsertQueryToQueue when a stage built no variables. InternalGetDataRequest resets
        /// it before every GetDataRequestSwitch call.
        /// </summary>
        private bool _isStageEmpty;
        /// <summary>
        /// Set by InsertQueryToQueue when a stage was really enqueued. Together with _isStageEmpty
        /// it tells whether any reply can arrive at all.
        /// </summary>
        private bool _isStageSent;
        protected GlobalConsts.eProjectType m_projectType;
        protected MibDeviceTypes _mibDeviceType;
        /// <summary>
        /// When the queue holds more than this many requests, the oldest is dropped before the new
        /// one is added. With 6 waiting, one is removed, leaving 5, and the new one brings it back
        /// to 6, so the queue never grows past 6.
        /// </summary>
        private const int QUEUE_ERROR_SIZE = 5;
        /// <summary>
        /// Guards m_requestQueue operations and the UpdateIndexSwitch call made when a read starts.
        /// </summary>
        protected readonly object m_lock = new object();
        /// <summary>
        /// Put in the Password of each SNMP user that GetSnmpUsersArray finds with a name, so the
        /// real value is never placed in the model.
        /// </summary>
        protected const string GENERAL_PASSWORD = "********";
        protected string m_location = String.Empty;

        /// <summary>
        /// Base time handed to GlobalMethods.GetDateTimeStrNew when GetSnmpUsersArray turns a
        /// user's last access value into text. It is not assigned in the code shown here.
        /// </summary>
        protected DateTime _rebootTime;
        #endregion

        #region Public memebers

        /// <summary>
        /// Reply values keyed by attribute name with the index appended, for example a name
        /// followed by "0". The TryExtract helpers and GetSnmpUsersArray read from it.
        /// </summary>
        public Dictionary<string, SNMPVariable> Results { get; set; }

        /// <summary>
        /// Sent with every query and write. IsMyResponse overrides can compare it with a reply's
        /// SessionID to pick out this device's replies.
        /// </summary>
        public string SessionId { get; protected set; }
        /// <summary>
        /// Copied into IsLowTput of every get query built by InsertQueryToQueue. Derived classes
        /// override it to mark slow links.
        /// </summary>
        protected virtual bool IsLowThroughput => false;

        /// <summary>
        /// The setter raises a change notification through Model.OnPropertyChanged so bound views
        /// refresh.
        /// </summary>
        public string Location
        {
            get { return m_location; }
            protected set
            {
                m_location = value;
                OnPropertyChanged(() => Location);
            }
        }

        /// <summary>
        /// Derived classes with more than a main unit override this. The base value says no
        /// read-only project applies.
        /// </summary>
        public virtual eReadOnlyStates ReadOnlyModeState
        {
            get { return eReadOnlyStates.ProjectUnspecified; }//if device supports only main unit
        }
        /// <summary>
        /// Once set, InsertQueryToQueue enqueues nothing, and a pending read handler returns before
        /// it unsubscribes or posts a callback.
        /// </summary>
        protected bool IsDisposed { get; set; }

        #endregion

        #region Properties
        /// <summary>
        /// Checked at the start of GetDataRequest; when false, reads are refused unless SpecialCase
        /// is true.
        /// </summary>
        public abstract bool IsAccessible { get; protected set; }
        /// <summary>
        /// An override returning true lets GetDataRequest run even while IsAccessible is false.
        /// </summary>
        protected virtual bool SpecialCase => false;
        public GlobalConsts.eProjectType ProjectType
        {
            get { return m_projectType; }
        }
        /// <summary>
        /// True while at least one item added by SetAttributeData or InsertAttributeData has not
        /// yet been sent by SetDataRequest.
        /// </summary>
        public bool HasDataToSet
        {
            get { return m_dirtyAttributes != null && m_dirtyAttributes.Count > 0; }
        }
        #endregion

        #region C-tor
        /// <summary>
        /// Stores the service and creates the query map, the write list and Results. Fields such as
        /// m_requestQueue, m_support and m_productObj must be assigned before the methods that use
        /// them run.
        /// </summary>
        protected DeviceBase(IBLService snmpService)
        {
            m_service = snmpService;
            _queries = new Dictionary<GlobalConsts.eQueryStages, Dictionary<string, CMibAttribute>>();
            m_dirtyAttributes = new List<CObjItem>();
            Results = new Dictionary<string, SNMPVariable>();
        }
        #endregion

        #region Dequeue Data

        /// <summary>
        /// Update function that calls for polling data from the device
        /// </summary>
        /// <param name="interrupt">Polling type</param>
        /// <param name="callback">Callback function</param>
        /// <param name="index">If problem exists that one index is enough to call then
        /// this parameter should be -1, in other cases need to be given index which</param>
        public void GetDataRequest(BLConsts.eMPBLInterrupts interrupt, ResultCallback<IUIResponse> callback, int index = 0)
        {
            // A device that is not accessible gets its error callback at once on the calling
            // thread, not posted. The request is logged and never queued.
            if (!IsAccessible && !SpecialCase)
            {
                if (callback != null)
                {
                    var resp = new AsyncResponceEventArgs<IUIResponse> { Error = new Error("Device not accessible.", null) };
                    callback(resp);
                }
                ErrorLogger.addToLog("Device not accessible. GetDataRequest() method call", interrupt.ToString(), LogLevel.INFO);
                GlobalMethods.Log($"Device not accessible. GetDataRequest() method call. type: {interrupt}", log:true);
                return;
            }

            //recovery procedure for sw product
            if (CheckForRecovery())
            {
                // While recovering, the request is handled like one that arrives during a running
                // read, so it waits in the queue and is not sent.
                _isSnmpBusy = true;
            }
            
            // Busy branch: the new request is only queued. It runs when the completion callback of
            // the running read takes it off the queue.
            if (_isSnmpBusy)
            {
                //when the communication is busy
                if (m_requestQueue.Any())
                {
                    // Peek shows the oldest waiting request, which is the one logged as holding up
                    // the queue.
                    var inter = m_requestQueue.Peek().Interrupt;
                    ErrorLogger.AddToLog("ERROR::DeviceBase:GetDataRequest - SNMP Query is Busy by ({0}). Queue count is {1}", inter, m_requestQueue.Count);
                }
                //if queries piled up more then 5 recenter dequeue
                if (m_requestQueue.Count > QUEUE_ERROR_SIZE)
                {
                    // Overflow: the oldest waiting request is removed to make room for the new
                    // one, and its caller is told the device is busy.
                    RequestItem item;
                    lock (m_lock)
                    {
                        item = m_requestQueue.Dequeue();
                    }
                    if (item.Callback != null)
                    {
                        var resp = new AsyncResponceEventArgs<IUIResponse> { Error = new Error("Device is busy.", null) };
                        // The dropped request's callback runs on the UI thread through
                        // Dispatch.OnUiThread, not on the context that made the request.
                        Dispatch.OnUiThread(() => item.Callback(resp));
                    }
                    ErrorLogger.AddToLog("ERROR::DeviceBase:GetDataRequest - SNMP Query queue error, dequeue request {0}", item.Interrupt);
                }
                lock (m_lock)
                {
                    // The new request keeps its own index, which is handed again to GetDataRequest
                    // when it is replayed.
                    m_requestQueue.Enqueue(new RequestItem(interrupt, callback, index));
                }
            }
            else
            {
                // The flag is raised before anything is sent, so calls that arrive while this read
                // is running take the queue branch.
                _isSnmpBusy = true;
                RequestItem item;
                lock (m_lock)
                {
                    item = new RequestItem(interrupt, callback, index);
                    // Runs under the lock and before InternalGetDataRequest, so an override can
                    // record the index before any query for it is built.
                    UpdateIndexSwitch(interrupt, item.Index);//defines index for function
                }
                // Completion chain: run the caller's callback, logging any exception so a failing
                // callback does not stop the queue, take the next item under the lock, clear the
                // busy flag, and reissue. The flag must be clear before the reissue, or
                // GetDataRequest would just queue the item again.
                InternalGetDataRequest(item.Interrupt, e =>
                {
                    try
                    {
                        if (item.Callback != null)
                        {
                            item.Callback(e);
                        }
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                    }
                    lock (m_lock)
                    {
                        // The captured item variable is reused for the next queued request; null
                        // means nothing is waiting.
                        item = null;
                        if (m_requestQueue.Count > 0)
                        {
                            item = m_requestQueue.Dequeue();
                        }
                    }
                    _isSnmpBusy = false;
                    if (item != null)
                    {
                        // The queued request goes through all the checks again: accessibility,
                        // recovery, busy. Its original index goes with it.
                        GetDataRequest(item.Interrupt, item.Callback, item.Index);
                    }
                }, index);
            }
        }

        /// <summary>
        /// Actually performs a dequeue request
        /// </summary>
        /// <param name="type">Polling type</param>
        /// <param name="callback">Callback function</param>
        /// <param name="index">If problem exists that one index is enough to call then
        /// this parameter should be -1, in other cases need to be given index which</param>
        protected void InternalGetDataRequest(BLConsts.eMPBLInterrupts type, ResultCallback<IUIResponse> callback, int index = 0)
        {
            // AsyncOperation captures the caller's SynchronizationContext. Replies come in on
            // another thread, but the callback is posted back to the context that started the
            // read.
            AsyncOperation operation = AsyncOperationManager.CreateOperation(null);

            // Declared as null first so the lambda can refer to itself and unsubscribe once the
            // last reply is in.
            EventHandler<MessageBaseEventArgs> eh = null;

            // Number of replies still awaited. GetDataRequestSwitch sets it, the handler counts it
            // down, and UpdateInternalData can change it through ref.
            int queriesCounter = 0;

            // Stays null on success. The first error reply fills it, and the final step then
            // attaches the response data to it.
            AsyncResponceEventArgs<IUIResponse> resp = null;

            eh = (o, e) => //this function expects to get event from the other thread
            {
                // Replies for another session are ignored entirely and do not count down.
                if (!IsMyResponse(e.SessionID)) return;

                queriesCounter--;

                try
                {
                    if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR)
                    {
                        // On success the derived class parses the reply, and through ref it can
                        // change how many replies remain.
                        UpdateInternalData(e, ref queriesCounter, type, index);
                    }
                    else
                    {
                        // Any error status ends the wait: the counter is forced to zero and the
                        // error is kept for the callback.
                        queriesCounter = 0;
                        resp = new AsyncResponceEventArgs<IUIResponse>
                        {
                            Error = new Error(e.ErrorStatus.ToString(), null)
                        };
                    }
                }
                catch (Exception ex)
                {
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }

                //omit not last queries
                if (queriesCounter > 0 && e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.ERR_ALL_QUERIES_FAILED)
                {
                    // Waits for more replies. With a counter of 3, the first two replies leave 2
                    // and 1 and return here, and the third reaches 0 and completes.
                    // ERR_ALL_QUERIES_FAILED completes at once, whatever the count.
                    return;
                }
                if (IsDisposed) return;
                // Unsubscribed before the callback is posted, so a late reply cannot complete the
                // same request a second time.
                m_service.UIResponseArrived -= eh;

                if (resp == null)
                {
                    // Success path: GetResponseDataObject supplies the data object for this
                    // interrupt type, along with the community and session of the last reply.
                    resp = new AsyncResponceEventArgs<IUIResponse>(new UIResponse(GetResponseDataObject(type), e.Community, type, e.SessionID, e.ErrorStatus));
                }
                else
                {
                    // Error path: the response carries no data and uses this device's SessionId,
                    // while the Error set earlier stays in place.
                    resp.Responce = new UIResponse(null, e.Community, type, SessionId, e.ErrorStatus);
                }
                operation.Post(state =>
                {
                    callback(resp);
                }
                    , null);
            };

            // Subscribed before any query is enqueued, so a reply that arrives quickly is not
            // missed.
            m_service.UIResponseArrived += eh;

            // Both stage flags are reset so they only reflect what InsertQueryToQueue does during
            // this switch call.
            _isStageEmpty = false;
            _isStageSent = false;
            // Enqueues the stages for this interrupt and sets how many replies to expect. Types
            // the switch does not handle give 0.
            GetDataRequestSwitch(type, out queriesCounter);
            // If a stage came out empty and nothing was sent, no reply can come, so the read is
            // treated as having no queries.
            if (_isStageEmpty && !_isStageSent) queriesCounter = 0;

            // Nothing to wait for: unsubscribe and post an ERR_ITEM_NO_INSTANCES response, with
            // the community cast from -1, to the caller's context.
            if (queriesCounter == 0)
            {
                m_service.UIResponseArrived -= eh;
                resp = new AsyncResponceEventArgs<IUIResponse>
                {
                    Responce = new UIResponse(null, (GlobalConsts.eCommunityType)(-1), type, SessionId, GlobalConsts.ErrorStatusSNMP.ERR_ITEM_NO_INSTANCES)
                };
                operation.Post(state =>
                {
                    callback(resp);
                }
                    , null);
            }
        }

        /// <summary>
        /// Template method that gets response object for interrupt type asked
        /// </summary>
        /// <param name="dataType">asking data object</param>
        /// <returns>response object</returns>
        protected abstract object GetResponseDataObject(BLConsts.eMPBLInterrupts dataType);

        /// <summary>
        /// Fills data dictionary with tags for querying
        /// </summary>
        protected abstract void FillQueriesWithAttributes();

        /// <summary>
        /// This method is only here because of issues with keeping index for IDU Alarm List,
        /// it does nothme else
        /// </summary>
        /// <param name="type"></param>
        /// <param name="index"></param>
        protected virtual void UpdateIndexSwitch(BLConsts.eMPBLInterrupts type, int index)
        {

        }

        /// <summary>
        /// Checks if enters to recovery state
        /// </summary>
        /// <returns></returns>
        protected virtual bool CheckForRecovery()
        {
            // The base never reports recovery, so GetDataRequest only queues while a read is
            // running.
            return false;
        }

        /// <summary>
        /// The base accepts every reply on the shared service. Overrides can filter by SessionId so
        /// several devices on one service do not consume each other's replies.
        /// </summary>
        protected virtual bool IsMyResponse(string sessionId)
        {
            return true;
        }

        /// <summary>
        /// The base does nothing, so the handler's decrement alone decides when a read completes.
        /// interrupType and index let overrides route parsing per request.
        /// </summary>
        protected virtual void UpdateInternalData(MessageBaseEventArgs e, ref int counter, BLConsts.eMPBLInterrupts interrupType = BLConsts.eMPBLInterrupts.eMP_QUEUE_RESERVED, int index = 0)
        {
        }
        #endregion

        #region Set Data

        /// <summary>
        /// Set prepared changes to device
        /// </summary>
        /// <param name="type">Should be SET type</param>
        /// <param name="callback">Callback function</param>
        public virtual void SetDataRequest(BLConsts.eMPBLInterrupts type, ResultCallback<IUIResponse> callback)
        {
            // Uses the device's own m_communityType as the community for the write.
            SetDataRequest(type, callback, m_communityType);
        }

        /// <summary>
        /// Set prepared changes to device
        /// </summary>
        /// <param name="type">Should be SET type</param>
        /// <param name="callback">Callback function</param>
        /// <param name="communityType">special community</param>
        public virtual void SetDataRequest(BLConsts.eMPBLInterrupts type, ResultCallback<IUIResponse> callback, GlobalConsts.eCommunityType communityType)
        {
            // Captures the caller's context so the set result is posted back to it.
            AsyncOperation operation = AsyncOperationManager.CreateOperation(null);

            EventHandler<MessageBaseEventArgs> eh = null;
            AsyncResponceEventArgs<IUIResponse> resp = null;
            // One reply ends a write: the first reply accepted by IsMyResponse unsubscribes the
            // handler and builds the result.
            eh = (o, e) =>
            {
                if (!IsMyResponse(e.SessionID)) return;
                m_service.UISetResponseArrived -= eh;

                resp = new AsyncResponceEventArgs<IUIResponse>(
                    new UIResponse(null, e.Community, type, e.SessionID, e.ErrorStatus));

                if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR)
                {
                    // On a failed write the response keeps the reply's status and adds an Error,
                    // so callers can test either one.
                    resp.Error = new Error("Set Data request", new Exception("Failed to set data"));
                }

                if (callback != null)
                {
                    operation.Post(state =>
                    {
                        callback(resp);
                    }
                        , null);
                }
            };

            // A write is only attempted when there are pending items; otherwise the caller gets a
            // "Not valid set parameters" error.
            if (m_dirtyAttributes != null && m_dirtyAttributes.Count > 0)
            {
                string attribute = string.Empty;
                int count = m_dirtyAttributes.Count;
                var data = new List<string>(count);

                foreach (CObjItem attributeItem in m_dirtyAttributes)
                {
                    // Each pending item becomes one attribute string. Items for which
                    // BuildAttribute returns null or empty are left out of the batch.
                    attribute = BLMethods.BuildAttribute(attributeItem, true);

                    if (!string.IsNullOrEmpty(attribute))
                    {
                        data.Add(attribute);
                    }
                }

                // The handler is subscribed only when a query is really sent, so it never waits
                // for a write that was not made.
                if (data.Count > 0)
                {
                    m_service.UISetResponseArrived += eh;
                    var query = new BLQueryMP(GlobalConsts.eQueryStages.eQUERY_SET, communityType, data, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    m_service.SetObjData(query);
                    // The pending list is emptied as soon as the batch is handed over, so the same
                    // items are not sent again whatever the device answers.
                    m_dirtyAttributes.Clear();
                }
            }
            else
            {
                // Nothing pending: an error response is posted without contacting the service.
                resp = new AsyncResponceEventArgs<IUIResponse>("Set Data request",
                                                            new Exception("Not valid set parameters"));
                if (callback != null)
                {
                    operation.Post(state =>
                    {
                        callback(resp);
                    }, null);
                }
            }
        }

        /// <summary>
        /// Set prepared changes to device
        /// </summary>
        /// <param name="type">Should be SET type</param>
        /// <param name="variable">MIB variable</param>
        /// <param name="index">MIB variable index</param>
        /// <param name="bytesString">Data as hex array</param>
        /// <param name="callback">Callback function</param>
        public void SetHexDataRequest(BLConsts.eMPBLInterrupts type, string variable, int index, byte[] bytesString, ResultCallback<IUIResponse> callback)
        {
            // Captures the caller's context so the write result is posted back to it.
            AsyncOperation operation = AsyncOperationManager.CreateOperation(null);

            EventHandler<MessageBaseEventArgs> eh = null;
            AsyncResponceEventArgs<IUIResponse> resp = null;
            // Handled like a SetDataRequest reply: the first reply accepted by IsMyResponse
            // unsubscribes the handler and reports success, or failure when the status is not
            // ERR_NO_ERROR.
            eh = (o, e) =>
            {
                if (!IsMyResponse(e.SessionID)) return;

                m_service.UISetResponseArrived -= eh;

                resp = new AsyncResponceEventArgs<IUIResponse>(
                    new UIResponse(null, e.Community, type, e.SessionID, e.ErrorStatus));

                if (e.ErrorStatus != GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR)
                {
                    resp.Error = new Error("Set Data request", new Exception("Failed to set data"));
                }

                if (callback != null)
                {
                    operation.Post(state =>
                    {
                        callback(resp);
                    }
                        , null);
                }
            };

            // An empty byte array is refused with an error, and nothing is sent.
            if (bytesString.Length > 0)
            {
                m_service.UISetResponseArrived += eh;
                // The raw bytes go to one variable and index, using the device's default community
                // and session.
                m_service.SetHexData(variable, index, bytesString, m_communityType, SessionId);
            }
            else
            {
                resp = new AsyncResponceEventArgs<IUIResponse>("Set Data request",
                                                            new Exception("Not valid set parameters"));
                operation.Post(state =>
                {
                    callback(resp);
                }, null);
            }
        }

        /// <summary>
        /// Serializes data for set polling
        /// </summary>
        /// <param name="mibName">MIB attribute name</param>
        /// <param name="mibValue">MIB attribute value</param>
        /// <param name="mibIndex">MIB attribute index</param>
        public virtual void SetAttributeData(string mibName, object mibValue, int mibIndex = 0)
        {
            // A null value is ignored. The item's type is the value's runtime type, and the index
            // is written with the invariant culture so its text does not depend on the thread's
            // culture.
            if (mibValue == null || m_dirtyAttributes == null) return;
            CObjItem objItem = new CObjItem(mibName, mibValue.GetType(), mibValue, mibIndex.ToString(CultureInfo.InvariantCulture));
            m_dirtyAttributes.Add(objItem);
        }

        public void InsertAttributeData(string mibName, object mibValue, int mibIndex = 0, int insertIndex = 0)
        {
            if (mibValue == null || m_dirtyAttributes == null) return;
            CObjItem objItem = new CObjItem(mibName, mibValue.GetType(), mibValue, mibIndex.ToString(CultureInfo.InvariantCulture));
            // Works like SetAttributeData but places the item at insertIndex, so it is sent before
            // the items after it. List.Insert throws when insertIndex is negative or larger than
            // the current count.
            m_dirtyAttributes.Insert(insertIndex, objItem);
        }

        /// <summary>
        /// Serializes data for set polling
        /// </summary>
        /// <param name="mibName">MIB attribute name</param>
        /// <param name="mibValue">MIB attribute value</param>
        /// <param name="mibIndexes">MIB attribute index List</param>
        public virtual void SetAttributeData(string mibName, object mibValue, List<int> mibIndexes)
        {
            // Adds one item per index, all with the same value; indexes [1, 3] give two items, for
            // index "1" and for index "3".
            if (mibValue == null || m_dirtyAttributes == null || mibIndexes == null) return;
            // An empty index list is logged as an error and adds nothing.
            if (mibIndexes.Count == 0)
            {
                ErrorLogger.addToLog("Wrong parameters received", "SetAttributeData", LogLevel.ERROR);
                return;
            }
            mibIndexes.ForEach(index =>
            {
                CObjItem objItem = new CObjItem(mibName, mibValue.GetType(), mibValue,
                                                index.ToString(CultureInfo.InvariantCulture));
                m_dirtyAttributes.Add(objItem);
            });
        }

        /// <summary>
        /// The base ignores the model parameters; derived classes override it to turn a model into
        /// pending items.
        /// </summary>
        public virtual void SetModelParameters(IModel newModelParameters, List<int> mibIndexes)
        {

        }
        #endregion

        #region Utils
        /// <summary>
        /// Uses the major and minor version stored in m_productObj to choose the supported
        /// features, then applies them. If the call throws, the exception is logged and result
        /// keeps its starting value of true.
        /// </summary>
        protected virtual bool UpdateSupportedFeaturesObj()
        {
            var result = true;
            try
            {
                result = m_support.UpdateSupportedFeatures(m_productObj.MajorVersion, m_productObj.MinorVersion);
                if (result)
                {
                    m_support.SetSupportedFeatures();
                }
                else
                {
                    ErrorLogger.addToLog("ERROR::Unsupported release.",
                                         string.Format("Version: {0}, {1}", m_productObj.MajorVersion, m_productObj.MinorVersion),
                                         LogLevel.ERROR);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return result;
        }

        /// <summary>
        /// Each case enqueues one query stage and returns how many UIResponseArrived events
        /// InternalGetDataRequest waits for, which can differ from the number of stages enqueued.
        /// eMP_IDU_HW_INFO enqueues one stage yet waits for 3 replies. Overrides can add interrupt
        /// types.
        /// </summary>
        protected virtual void GetDataRequestSwitch(BLConsts.eMPBLInterrupts type, out int queriesCounter)
        {
            switch (type)
            {
                //program report request
                case BLConsts.eMPBLInterrupts.eMP_PROG_REPORT_INFO:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_PROG_REPORT_INFO, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                //agent version request
                case BLConsts.eMPBLInterrupts.eMP_AGENT_VERSION:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_GET_AGENT_VERSION, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    // Waits for 2 replies for this single stage.
                    queriesCounter = 2;
                    break;

                case BLConsts.eMPBLInterrupts.eMP_AGENT_VERSION_SIXTEEN:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_GET_AGENT_VERSION_SIXTEEN, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    // Waits for 3 replies for this single stage.
                    queriesCounter = 3;
                    break;
                //Software Product information request
                case BLConsts.eMPBLInterrupts.eMP_SW_PRODUCT_INFO:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_GET_SW_PRODUCT_INFO, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                //Device Identification:  DeviceName and DeviceIdentity
                case BLConsts.eMPBLInterrupts.eMP_ID_DEVICE_NAME:
                // These three interrupt types share one identification stage and wait for one
                // reply.
                case BLConsts.eMPBLInterrupts.eMP_ODU_DEVICE_NAME:
                case BLConsts.eMPBLInterrupts.eMP_ODU_DEVICE_IDENTITY:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_DEVICE_IDENTIFICATION, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_IDU_DEVICE_IDENTITY:
                case BLConsts.eMPBLInterrupts.eMP_IDU_SIFT_VERSION:
                case BLConsts.eMPBLInterrupts.eMP_SIFT_VERSION:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_DEVICE_FW_VERSION, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_IDU_PRODUCT_NAME:
                case BLConsts.eMPBLInterrupts.eMP_UNIT_ID:
                case BLConsts.eMPBLInterrupts.eMP_PRODNAME_PRODUCT_TYPE:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_AGENT_VERSION, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                //Maintenance->Identification->ODU
                case BLConsts.eMPBLInterrupts.eMP_ODU_DEVICE_INFO:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_MAINT_ODU, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_ODU_HARDWARE_INFO:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_MAINT_ODU_HARDWARE, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_IDU_PLM_VERSION:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_MAINT_IDU_PLM, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_IDU_HW_INFO:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_MAINT_IDU, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    // Waits for 3 replies; the file-management version cases below reuse this
                    // stage but wait for 2.
                    queriesCounter = 3;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_IDU_LICENSE_KEY:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_IDU_LICENSE_KEY, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 3;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_IDU_REQ_LICENSE_KEY:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_GENERATE_REQ_LICENSE_KEY, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_MANAGMENT_COM:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_SNMP_MANAGMENT_COM, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;

                case BLConsts.eMPBLInterrupts.eMP_EXTERNAL_RT:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_EXTERNAL_RT, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_FILE_MANAGMENT_VER:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_MAINT_IDU, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    // Same stage as eMP_IDU_HW_INFO, but only 2 replies are awaited before the
                    // callback.
                    queriesCounter = 2;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_FILE_MANAGMENT_VER_MASTER:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_MAINT_IDU, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 2;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_RBL_BOARD_TELECOM:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_RBL_BOARD_TELECOM, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_RBL_BOARD_HW_BASE_LINE:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_RBL_BOARD_HW_BASE_LINE, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_RBL_SFP_MODULE:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_RBL_SFP_MODULE, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                case BLConsts.eMPBLInterrupts.eMP_RBL_SW_BASE_LINE:
                    InsertQueryToQueue(GlobalConsts.eQueryStages.eQUERY_RBL_SW_BASE_LINE, SessionId, GlobalConsts.eBusinessLogicTypes.eSNMP_TYPE);
                    queriesCounter = 1;
                    break;
                default:
                    // Types not listed here enqueue nothing; a count of 0 makes
                    // InternalGetDataRequest answer at once with ERR_ITEM_NO_INSTANCES.
                    queriesCounter = 0;
                    break;
            }
        }
        /// <summary>
        /// for IDU management SNMP Users value - used at the method GetSnmpUsersArray
        /// </summary>
        /// <param name="isNewVersion"></param>
        /// <returns></returns>
        protected List<ISnmpUser2> GetSnmpUsersArray(bool isNewVersion)
        {
            // Builds one entry per user slot from Results, with keys made by appending the slot
            // number to each attribute name. Slots missing the user name key are skipped, so the
            // list can be shorter than the slot count and its Index values can have gaps.
            int outValInt;

            // A new version has 10 user slots, an older one 7, numbered from 1.
            int numOfSnmpUsers = isNewVersion ? 10 : 7;

            List<ISnmpUser2> snmpUsersArray = new List<ISnmpUser2>(numOfSnmpUsers);
            for (int i = 1; i <= numOfSnmpUsers; i++)
            {
                // For slot 3 the key is the user name attribute followed directly by "3", with no
                // separator.
                string tmpUserName = MibAttributes.SnmpUserName + i;
                string tmpProfile = MibAttributes.SnmpProfile + i;
                string tmpLastAccessTime = MibAttributes.SnmpLastAccessTime + i;

                SnmpUserNew newSnmpUser = new SnmpUserNew();


                if (Results.ContainsKey(tmpUserName))
                {
                    if (!string.IsNullOrEmpty(Results[tmpUserName].Value))
                    {
                        // A last access value of "0" gives an empty string; any other value is
                        // turned into text relative to _rebootTime.
                        string lastAccessTime = Results[tmpLastAccessTime].Value != "0"
                                                    ? GlobalMethods.GetDateTimeStrNew(
                                                        Results[tmpLastAccessTime].Value, _rebootTime)
                                                    : string.Empty;

                        // A profile that cannot be parsed as an integer becomes 0.
                        int tmpProfileAttrValue = int.TryParse(Results[tmpProfile].Value, out outValInt) ? outValInt : 0;

                        // A named user gets the masked password and no Profile set here, only
                        // ProfileAttrValue.
                        newSnmpUser = new SnmpUserNew
                        {
                            Index = i,
                            UserName = Results[tmpUserName].Value,
                            Password = GENERAL_PASSWORD,
                            LastAccessTime = lastAccessTime,
                            ProfileAttrValue = tmpProfileAttrValue,
                            IsNewVersion = isNewVersion
                        };
                    }
                    else
                    {
                        // A slot with an empty name still gets an entry, with empty strings and a
                        // Null profile, so the slot can be shown as free.
                        newSnmpUser = new SnmpUserNew
                        {
                            Index = i,
                            UserName = string.Empty,
                            Password = string.Empty,
                            Profile = SnmpUserProfile.Null,
                            LastAccessTime = string.Empty,
                            ProfileAttrValue = 0,
                            IsNewVersion = isNewVersion
                        };
                    }

                    snmpUsersArray.Add(newSnmpUser);
                }
            }
            return snmpUsersArray;
        }

        #endregion

        #region Update Data

        /// <summary>
        /// Fills data dictionary with tags for querying
        /// </summary>
        /// <param name="queryStage">Enum that points on parameter that is queried</param>
        protected List<string> BuildVariablesList(GlobalConsts.eQueryStages queryStage)
        {
            // Returns an empty list, with a log entry, when no queries exist or the stage is not
            // in _queries. An exception is logged and whatever was built so far is returned.
            var list = new List<string>();
            try
            {
                if (_queries == null || _queries.Count == 0)
                {
                    ErrorLogger.addToLog("Queries are empty", queryStage.ToString(), LogLevel.ERROR);
                    return list;
                }

                Dictionary<string, CMibAttribute> queryDict;
                if (_queries.ContainsKey(queryStage))
                {
                    queryDict = _queries[queryStage];
                }
                else
                {
                    ErrorLogger.addToLog(String.Format("Not recognized query {0} requested", queryStage), queryStage.ToString(), LogLevel.WARNING);
                    return list;
                }

                foreach (var queryKey in queryDict.Keys)
                {
                    var mibAttr = queryDict[queryKey];
                    // Only attributes that are both supported and activated are queried; others
                    // are skipped without a log entry.
                    if (mibAttr.Supported && mibAttr.Activated)
                    {
                        // One variable is built per index, so an attribute with indices [0, 1]
                        // adds two variables.
                        for (int index = 0; index <= mibAttr.Indices.Count - 1; index++)
                        {
                            // Joins the name and index into the variable string; an empty result
                            // is left out.
                            string attribute = BLMethods.GetAttribute(mibAttr.Name, mibAttr.Indices[index]);
                            if (!string.IsNullOrEmpty(attribute))
                            {
                                list.Add(attribute);
                            }
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return list;
        }

        /// <summary>
        /// Update queries and send thier to service for dqeueue
        /// </summary>
        /// <param name="queryStage"></param>
        /// <param name="sessionId"></param>
        /// <param name="type"></param>
        protected virtual void InsertQueryToQueue(GlobalConsts.eQueryStages queryStage, string sessionId, GlobalConsts.eBusinessLogicTypes type = GlobalConsts.eBusinessLogicTypes.eNORMAL_TYPE)
        {
            // After disposal nothing is enqueued, and neither stage flag is set.
            if (IsDisposed) return;
            List<String> list = BuildVariablesList(queryStage);
            if (list.Count > 0)
            {
                // All variables of the stage go in one query, marked low throughput when
                // IsLowThroughput is true.
                var dataArrived = new BLQueryMP(queryStage, m_communityType, list, sessionId, type) { IsLowTput = IsLowThroughput };
                m_service.EnqueueQuery(dataArrived, m_communityType);
                // Records that at least one stage was sent, which keeps InternalGetDataRequest
                // from treating the read as empty.
                _isStageSent = true;
            }
            else
            {
                // Records an empty stage; if no stage was sent either, InternalGetDataRequest
                // answers at once.
                _isStageEmpty = true;
                ErrorLogger.AddToLog("ERROR::InsertQueryToQueue - variables count is 0 in {0} query stage", queryStage);
            }
        }

        /// <summary>
        /// Reads the product values stored under each attribute name with "0" appended. A field
        /// changes only when its value is present and valid, otherwise its earlier value stays. It
        /// supplies the versions that UpdateSupportedFeaturesObj reads.
        /// </summary>
        protected virtual void UpdateAgentVersionValues()
        {
            ErrorLogger.addToLog("update agent sessionID: " + SessionId, SessionId);
            int outVal;
            string strOutVal;
            if (TryExtractStringVal(Results, MibAttributes.ProductId + "0", out strOutVal))
            {
                m_productObj.ProductId = strOutVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.MajorAgentVersion + "0", out outVal))
            {
                m_productObj.MajorVersion = outVal;
            }
            if (TryExtractIntVal(Results, MibAttributes.MinorAgentversion + "0", out outVal))
            {
                m_productObj.MinorVersion = outVal;
            }
            if (TryExtractStringVal(Results, MibAttributes.OduAdmProductType + "0", out strOutVal))
            {
                m_productObj.ProductType = strOutVal;
            }
        }

        /// <summary>
        /// The base has no software capabilities query; derived classes override it to add one.
        /// </summary>
        protected virtual void UpdateSwCapabilitiesQuery()
        {
        }
        /// <summary>
        /// An empty or null capability string is ignored. Otherwise the string updates m_support,
        /// and the software features are applied only when that update succeeds.
        /// </summary>
        protected virtual void UpdateSoftwareCapabilitiesObj(string swCapString)
        {
            if (swCapString.IsNullOrEmpty()) return;
            try
            {
                var result = m_support.UpdateSupportedFeatures(swCapString);
                if (result)
                {
                    m_support.SetSoftwareCapabilitiesFeatures();
                }
                else
                {
                    ErrorLogger.addToLog("Software Capabilities Features could not be updated", string.Empty, LogLevel.ERROR);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Hook for derived classes to add queries after the agent version is known; the base adds
        /// none.
        /// </summary>
        protected virtual void FillPostAgentQuery()
        {
        }
        protected virtual void UpdatePostAgentVersionValues()
        {
        }

        /// <summary>
        /// Update function that operates on results of query
        /// </summary>
        /// <param name="e">Response object</param>
        protected virtual void DeviceDataUpdated(object sender, MessageBaseEventArgs e)
        {
            // Handles replies outside a GetDataRequest chain. The thread culture is set before
            // parsing because the TryExtract helpers parse with the current culture; the local
            // counter is passed only to satisfy the ref and is then discarded.
            int queriesCounter = 0;
            if (e.ErrorStatus == GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR)
            {
                Thread.CurrentThread.CurrentCulture = GlobalConsts.DefaultCulture;
                UpdateInternalData(e, ref queriesCounter);
            }
            else
            {
                // Error replies are only logged; Results and derived state are left as they were.
                GlobalMethods.Log($"Response with error {e.ErrorStatus} Query stage: {e.QueryStage} SessionId: {e.SessionID}");
            }
        }

        /// <summary>
        /// Trys to extract asking string value from result dictionary if its present
        /// </summary>
        /// <param name="results">Result Dictionary</param>
        /// <param name="keyString">Key to result dictionary</param>
        /// <param name="outVal">Out value</param>
        /// <param name="errMsg">Error description</param>
        /// <returns></returns>
        public bool TryExtractIntVal(IDictionary<string, SNMPVariable> results, string keyString, out int outVal, string errMsg = null)
        {
            // A missing key returns false with no log entry. A present value that cannot be parsed
            // is logged and returns false with outVal 0, so "12" gives 12 and "abc" gives false.
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                if (int.TryParse(results[keyString].Value, out outVal))
                {
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + " Parsing failed\n", GetType().Name, LogLevel.ERROR);
            }

            return false;
        }

        /// <summary>
        /// Trys to extract asking string value from result dictionary if its present
        /// </summary>
        /// <param name="results">Result Dictionary</param>
        /// <param name="keyString">Key to result dictionary</param>
        /// <param name="outVal">Out value</param>
        /// <param name="errMsg">Error description</param>
        /// <returns></returns>
        public bool TryExtractStringVal(IDictionary<string, SNMPVariable> results, string keyString, out string outVal, string errMsg = null)
        {
            // A null or empty value counts as a failure and is logged; outVal stays empty.
            outVal = string.Empty;
            if (results.ContainsKey(keyString))
            {
                if (!string.IsNullOrEmpty(results[keyString].Value))
                {
                    outVal = results[keyString].Value;
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + " String value is Null or Empty", GetType().Name, LogLevel.ERROR);
            }

            return false;
        }

        /// <summary>
        /// Trys to extract asking string value emprty allowed from result dictionary if its present
        /// </summary>
        /// <param name="results">Result Dictionary</param>
        /// <param name="keyString">Key to result dictionary</param>
        /// <param name="outVal">Out value</param>
        /// <param name="errMsg">Error description</param>
        /// <returns></returns>
        public bool TryExtractStringValEmptyAllowed(IDictionary<string, SNMPVariable> results, string keyString, out string outVal, string errMsg = null)
        {
            // A present key always succeeds, and its value is returned as is, even when it is null
            // or empty; a missing key returns false with outVal empty.
            outVal = string.Empty;
            if (results.ContainsKey(keyString))
            {
                outVal = results[keyString].Value;
                return true;
            }

            return false;
        }

        /// <summary>
        /// Trys to extract asking string value from result dictionary if its present
        /// </summary>
        /// <param name="results">Result Dictionary</param>
        /// <param name="keyString">Key to result dictionary</param>
        /// <param name="outVal">Out value</param>
        /// <param name="errMsg">Error description</param>
        /// <returns></returns>
        public bool TryExtractUnsignIntVal(IDictionary<string, SNMPVariable> results, string keyString, out uint outVal, string errMsg = null)
        {
            // Parses as an unsigned integer, so "-1" fails and is logged, and outVal stays 0.
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                if (uint.TryParse(results[keyString].Value, out outVal))
                {
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + "MIB value is not UnsignInt, parsing failed", GetType().Name, LogLevel.ERROR);
            }

            return false;
        }

        /// <summary>
        /// Trys to extract asking string value from result dictionary if its present
        /// </summary>
        /// <param name="results">Result Dictionary</param>
        /// <param name="keyString">Key to result dictionary</param>
        /// <param name="outVal">Out value</param>
        /// <param name="errMsg">Error description</param>
        /// <returns></returns>
        public bool TryExtractDoubleVal(IDictionary<string, SNMPVariable> results, string keyString, out double outVal, string errMsg = null)
        {
            // Parsed with the current culture, so "1.5" gives 1.5 only where the decimal separator
            // is a period; DeviceDataUpdated sets the culture before its parsing.
            outVal = 0;
            if (results.ContainsKey(keyString))
            {
                if (Double.TryParse(results[keyString].Value, out outVal))
                {
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + "MIB value is not Double, parsing failed", GetType().Name, LogLevel.ERROR);
            }

            return false;
        }

        public bool TryExtractBytesVal(IDictionary<string, SNMPVariable> results, string keyString, out byte[] outVal, string errMsg = null)
        {
            // Returns the raw bytes of the reply. A present key with null bytes is logged and
            // returns false.
            outVal = null;
            if (results.ContainsKey(keyString))
            {
                if (results[keyString].ValueBytes != null)
                {
                    outVal = results[keyString].ValueBytes;
                    return true;
                }
                ErrorLogger.addToLog(errMsg ?? keyString + " Parsing failed\n", GetType().Name, LogLevel.ERROR);
            }

            return false;
        }
        #endregion

        #region Scheduling

        /// <summary>
        /// Function that calls polling update
        /// </summary>
        /// <param name="data">State of polling</param>
        protected virtual void ServiceScheduleTimerFired(object data)
        {
            // The base only logs a null state and does no polling; derived classes override it to
            // run their scheduled reads.
            if (data == null)
            {
                ErrorLogger.addToLog("Empty scheduler data.", "m_service_ScheduleTimerFired", LogLevel.ERROR);
                return;
            }
        }

        #endregion
    }
}
