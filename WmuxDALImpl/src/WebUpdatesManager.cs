/*
 * Checks a web server for updates for a connected device and exposes the result as bindable
 * properties. Callback receives the device, band and system models and builds a table of parameter
 * values. It splices those values into the configured URL template and hands the URL and its query
 * part to a BackgroundWorker. On the worker thread IsAddressValid POSTs the query with its format
 * slot set to "connect", parses the key=value reply into UpdatesData and may store a redirect
 * target in the settings. On completion the page visibility flags are set and Navigate publishes
 * UpdatesSource and an "info" POST body for a view to load, while a one-minute timer can cancel
 * work not yet started, and Clear releases everything so the next Callback starts over.
 */
using System;
using System.IO;
using System.Net;
using System.ComponentModel;
using System.Collections.Generic;
using System.Timers;

using LogoFX.Core;
using LogoFX.Infra.Interfaces;

using Caliburn.Micro;
using LogoFX.Async;
using LogoFX.Data;
using SystemInfo;
using System.Reflection;

using BraveRo;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALCommon;
using ZalmeRio;
using System.Text;
namespace WmuxDALImpl
{
    /// <summary>
    /// State persists across calls to Callback: the worker, timer, parsed reply and models stay
    /// until Clear. Model supplies the OnPropertyChanged used by the bindable properties.
    /// </summary>
    public class WebUpdatesManager : Model, IWebUpdatesManager
    {
        /// <summary>
        /// Created lazily by the first Callback after construction or Clear. Its DoWork runs
        /// IsAddressValid off the caller's thread, and its RunWorkerCompleted handler decides what
        /// to show.
        /// </summary>
        private BackgroundWorker _worker;
        /// <summary>
        /// Backing fields kept as opposites by the DefaultPageVisibility setter, the only place
        /// either is assigned; BrowserVisibility has no setter of its own.
        /// </summary>
        private bool _displayDefaultPage;
        private bool _browserVisibility;
        /// <summary>
        /// Key=value pairs from the last server reply. They are filled on the worker thread and
        /// later read by Navigate, and the dictionary is reused and cleared on each read rather
        /// than replaced.
        /// </summary>
        private Dictionary<string, string> _responceDataList;
        /// <summary>
        /// Replaced by a new value only when a reply has at least three pairs, and cleared when no
        /// reply could be read.
        /// </summary>
        private SUpdatesData _updatesData;
        private string _source;
        /// <summary>
        /// True only for the request started by the first Callback after the worker is created. On
        /// failure, RunWorkerCompleted shows the default page only for that request.
        /// </summary>
        private bool _firstTime;
        /// <summary>
        /// Holds the list received in Callback itself, not a copy, so Clear empties the caller's
        /// list as well.
        /// </summary>
        private IList<IModel> _dataModels;

        /// <summary>
        /// One-minute timer restarted on every Callback. When it fires it stops itself and asks a
        /// busy worker to cancel.
        /// </summary>
        private Timer m_timeoutTimer;

        protected IRuntimeSettings _settings;
        protected IDevice _device;
        /// <summary>
        /// Parameter values keyed by enum member. Each UpdateValuesList call rebuilds them from
        /// scratch, and FillAddressWithParams reads them.
        /// </summary>
        protected Dictionary<GlobalConsts.eServerParams, string> _values;

        private IBand _bandModel;
        private ISystem _systemModel;
        /// <summary>
        /// Used as the HTTP request timeout in milliseconds, i.e. 10 seconds.
        /// </summary>
        internal const int INTERVAL_FIRST = 10000;
        internal const int INTERVAL = 3600000;
        /// <summary>
        /// Backing field for UpdatesParameters, the UTF-8 POST body last assigned by IsAddressValid
        /// or Navigate.
        /// </summary>
        private byte[] _parameters;

        /// <summary>
        /// Stored as the QueryParameter value, so the spliced query keeps a {0} format slot.
        /// IsAddressValid fills that slot with "connect" and Navigate fills it with "info".
        /// </summary>
        private const string QUERY_PARAM = "{0}";

        /// <summary>
        /// Splits each reply line. A line containing more than one '=' yields more than two parts
        /// and is skipped by ReadHttpWebConnectionResponce.
        /// </summary>
        private readonly static char[] VALUE_DELIMITER = new char[] { '=' };

        //latest
        private const string NEW_URL = "NewURL";
        /// <summary>
        /// Reply keys copied into UpdatesData when a reply has at least three pairs. NewURL, when
        /// present and non-empty, replaces the navigation address in Navigate.
        /// </summary>
        private const string LATEST_VERSION = "LatestManager";
        private const string LATEST_URL = "LatestManagerURL";
        private const string LATEST_NOTIFY = "LatestManagerNotify";

        /// <summary>
        /// Exits on an error, an empty settings URL or a DataObject that is not an
        /// IList&lt;IModel&gt;. Otherwise it collects the models, builds and fills the address,
        /// starts the timeout and launches the worker. A call that finds the worker busy still
        /// restarts the timer and clears _firstTime, but starts no request.
        /// </summary>
        internal void Callback(AsyncResponceEventArgs<IUIResponse> e)
        {
            ErrorLogger.addToLog(" WebUpdatesManager Callback", string.Empty, LogLevel.Trace);
            // e is tested first, so the error description is read only when e exists.
            if (e == null || e.Error != null)
            {
                ErrorLogger.addToLog("WebUpdatesManager Check for updates parameters request failed", e == null ? string.Empty : e.Error.Description, LogLevel.Error);
                return;
            }

            // First call after construction or Clear: wire up the worker, mark the coming request
            // as the first, and fetch the settings, which Clear sets to null.
            if (_worker == null)
            {
                ErrorLogger.addToLog("WebUpdatesManager Callback _worker == null", string.Empty, LogLevel.Trace);
                _worker = new BackgroundWorker();
                _worker.WorkerSupportsCancellation = true;
                _worker.DoWork += _worker_DoWork;
                _worker.RunWorkerCompleted += _worker_RunWorkerCompleted;

                _firstTime = true;

                _settings = IoC.Get<IRuntimeSettings>(); 
            }

            // Nothing is sent without a URL template. The worker stays created, so a later
            // Callback reuses it.
            if (string.IsNullOrEmpty(_settings.UrlAddress))
            {
                ErrorLogger.addToLog("WebUpdatesManager Check for updates - URL is empty", string.Empty, LogLevel.Error);
                return;
            }

            if (!(e.Responce.DataObject is IList<IModel>))
            {
                ErrorLogger.addToLog("WebUpdatesManager Check for updates - Wrong data", string.Empty, LogLevel.Error);
                return;
            }
            
            ErrorLogger.addToLog("WebUpdatesManager Callback create data model", string.Empty, LogLevel.Trace);

            _dataModels = e.Responce.DataObject as IList<IModel>;

            // Each model is tested against all three interfaces, so one object may fill several
            // fields. When several models match the same interface, the last one in the list wins,
            // and fields with no match keep whatever an earlier Callback stored.
            foreach (IModel var in _dataModels)
            {
                if (var is IDevice)
                {
                    ErrorLogger.addToLog("WebUpdatesManager Callback  model is IDevice", string.Empty, LogLevel.Trace);
                    _device = var as IDevice;
                }
                if (var is IBand)
                {
                    ErrorLogger.addToLog("WebUpdatesManager Callback model is IBand", string.Empty, LogLevel.Trace);
                    _bandModel = var as IBand;
                }
                if(var is ISystem)
                {
                    ErrorLogger.addToLog("WebUpdatesManager Callback model is ISystem", string.Empty, LogLevel.Trace);
                    _systemModel = var as ISystem;
                }
            }

            ErrorLogger.addToLog("WebUpdatesManager Callback _settings.UrlAddress ", _settings.UrlAddress,LogLevel.Trace);

            // A local copy is filled, so _settings.UrlAddress keeps its placeholders for the next
            // call.
            string address = _settings.UrlAddress;


            ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList", string.Empty, LogLevel.Trace);
            // Must run before FillAddressWithParams, which reads _values. It depends on _device,
            // _bandModel and _systemModel being set by the loop above.
            UpdateValuesList();

            ErrorLogger.addToLog("WebUpdatesManager Callback do FillAddressWithParams", string.Empty, LogLevel.Trace);
            FillAddressWithParams(ref address);

            ErrorLogger.addToLog("WebUpdatesManager Callback do AddTimeoutTimer", string.Empty, LogLevel.Trace);
            AddTimeoutTimer();

            ErrorLogger.addToLog("WebUpdatesManager Callback do separate address and parameters for POST", string.Empty, LogLevel.Trace);
            // The address is expected to contain '?'. For example,
            // host/check?CultureID=&QueryParameter= becomes the URL host/check and the body
            // CultureID=en-US&QueryParameter={0}.
            string l_parameters = address.Substring(address.IndexOf("?") + 1);

            address = address.Substring(0,address.IndexOf("?"));

            ErrorLogger.addToLog("WebUpdatesManager Callback do start navigation in background thread", string.Empty, LogLevel.Trace);
            // A request already running keeps its own argument; this call's address is dropped,
            // not queued.
            if (!_worker.IsBusy)
            {
                _worker.RunWorkerAsync(new UpdatesArgument(address, l_parameters, _firstTime));
            }

            _firstTime = false;
        }

        /// <summary>
        /// removes all referneces on worker
        /// </summary>
        public void Clear()
        {

            // Handlers are detached before Dispose so neither runs for this worker again. Setting
            // the field to null makes the next Callback build a fresh worker and mark its request
            // as first.
            if (_worker != null)
            {
                _worker.DoWork -= _worker_DoWork;
                _worker.RunWorkerCompleted -= _worker_RunWorkerCompleted;
                _worker.Dispose();
                _worker = null;
            }
            // Detached, stopped and released; AddTimeoutTimer creates a new timer on the next
            // Callback.
            if (m_timeoutTimer != null)
            {
                m_timeoutTimer.Elapsed -= Timer_Elapsed;
                m_timeoutTimer.Stop();
                m_timeoutTimer.Dispose();
                m_timeoutTimer = null;
            }

            if (_values != null)
            {
                _values.Clear();
            }

            if (_responceDataList != null)
            {
                _responceDataList.Clear();
            }

            if (_dataModels != null)
            {
                _dataModels.Clear();
            }

            _updatesData.Clear();

            // Models and settings are dropped. Callback fetches the settings again because _worker
            // is null by then.
            _bandModel = null;
            _systemModel = null;
            _device = null;
            _settings = null;
        }

        /// <summary>
        /// Parameters values list
        /// </summary>
        protected virtual void UpdateValuesList()
        {
            // Rebuilds _values from the assembly version, the culture, the OS type and the device,
            // band and system models, and a derived class can override it. Any exception, such as
            // a missing model, is logged and leaves _values holding only the entries added before
            // it.
            ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList internal", string.Empty, LogLevel.Trace);
            try
            {
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList create dict", string.Empty, LogLevel.Trace);
                _values = new Dictionary<GlobalConsts.eServerParams, string>();

                // override this in local WEB manager

                string nmsVer = Assembly.GetExecutingAssembly().GetName().Version.ToString();
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList nmsVer", nmsVer, LogLevel.Trace);
                string[] l_verArr = nmsVer.Split('.');
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList l_verArr.Length", l_verArr.Length.ToString(), LogLevel.Trace);
                if (l_verArr.Length == 4)
                {
                    ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList l_verArr.Length == 4", string.Empty, LogLevel.Trace);
                    if (l_verArr[2].Length == 1)
                    {
                        l_verArr[2] = "0" + l_verArr[2];
                    }
                    nmsVer = string.Format("{0}.{1}.{2}_b{3}", l_verArr[0], l_verArr[1], l_verArr[2], l_verArr[3]);
                    ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList nmsVer after build ", nmsVer, LogLevel.Trace);
                }
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList _values.Add nmsVer", nmsVer, LogLevel.Trace);
                _values.Add(GlobalConsts.eServerParams.NMSVersion, nmsVer);
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList _values.Add QUERY_PARAM", QUERY_PARAM, LogLevel.Trace);
                // The value is the literal {0}, a format slot that string.Format fills later.
                _values.Add(GlobalConsts.eServerParams.QueryParameter, QUERY_PARAM);
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList _values.Add GlobalResource.Culture.Name", GlobalResource.Culture.Name, LogLevel.Trace);
                _values.Add(GlobalConsts.eServerParams.CultureID, GlobalResource.Culture.Name);
                ErrorLogger.addToLog("WebUpdatesManager Callback do UpdateValuesList _values.Add GetOsVersion().ToString()", GetOsVersion().ToString(), LogLevel.Trace);
                // The OsTypes member is sent as its integer value.
                _values.Add(GlobalConsts.eServerParams.Base_Flavor_ID, (GetOsVersion().ToString()));

                ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add _device.Product.ProductId", _device.Product.ProductId, LogLevel.Trace);
                _values.Add(GlobalConsts.eServerParams.ProdID, _device.Product.ProductId);
				
				ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add _device.Product.SwVersion", _device.Product.SwVersion, LogLevel.Trace);
                _values.Add(GlobalConsts.eServerParams.SwVersion, _device.Product.SwVersion);
                ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add  _device.Product.HwVersion", _device.Product.HwVersion, LogLevel.Trace);
                _values.Add(GlobalConsts.eServerParams.HwVersion, _device.Product.HwVersion);
                ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add (_device.Product.MajorVersion * 100 + _device.Product.MinorVersion)", (_device.Product.MajorVersion * 100 + _device.Product.MinorVersion).ToString(), LogLevel.Trace);
                // Major and minor are packed as major*100+minor, e.g. 2 and 7 give 207.
                _values.Add(GlobalConsts.eServerParams.VAR, ((_device.Product.MajorVersion * 100 + _device.Product.MinorVersion).ToString()));
                ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add _device.Product.SerialNumber", _device.Product.SerialNumber, LogLevel.Trace);
                _values.Add(GlobalConsts.eServerParams.SNO, (_device.Product.SerialNumber));
                // UID is the serial number when it is non-empty, and the Ethernet MAC address
                // otherwise.
                if (!string.IsNullOrEmpty(_device.Product.SerialNumber))
                {
                    ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add _device.Product.SerialNumber", _device.Product.SerialNumber, LogLevel.Trace);
                    _values.Add(GlobalConsts.eServerParams.UID, _device.Product.SerialNumber);
                }
                else
                {
                    ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add _device.Product.EthMacAddress", _device.Product.EthMacAddress, LogLevel.Trace);
                    _values.Add(GlobalConsts.eServerParams.UID, _device.Product.EthMacAddress);
                }

                // for antena 
                if(_device is IHaveAntenna)
                {
                    // Only devices with an antenna send FreqID, taken from the band model's
                    // BandId.
                    ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add _bandModel.FreqId", _bandModel.BandId, LogLevel.Trace);
                    _values.Add(GlobalConsts.eServerParams.FreqID, _bandModel.BandId);
                }

                double value;
                // A numeric uptime is converted to days by GetSystemUpTime, and any other text is
                // sent unchanged. Both parsing and formatting follow the current culture.
                if (double.TryParse(_systemModel.SysUpTime, out value))
                {
                    ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add GetSystemUpTime(value)", GetSystemUpTime(value), LogLevel.Trace);
                    _values.Add(GlobalConsts.eServerParams.UPTime, (GetSystemUpTime(value)));
                }
                else
                {
                    ErrorLogger.addToLog("Callback do UpdateValuesList _values.Add  _systemModel.SysUpTime", _systemModel.SysUpTime, LogLevel.Trace);
                    _values.Add(GlobalConsts.eServerParams.UPTime, (_systemModel.SysUpTime));
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// For each eServerParams member whose name appears in the address, inserts its value one
        /// character past the end of the name, i.e. just after the following '='. Members absent
        /// from _values or holding null stay blank. An exception is logged and leaves the address
        /// with whatever was inserted so far, and the caller still uses it.
        /// </summary>
        private void FillAddressWithParams(ref string address)
        {
            try
            {
                foreach (GlobalConsts.eServerParams paramType in Enum.GetValues(typeof(GlobalConsts.eServerParams)))
                {
                    string paramName = Enum.GetName(typeof(GlobalConsts.eServerParams), paramType);
                    ErrorLogger.addToLog("WebUpdatesManager Callback do FillAddressWithParams paramName ", paramName, LogLevel.Trace);
                    // This is a plain substring match, and only the first occurrence of each name
                    // is filled.
                    if (address.Contains(paramName))
                    {
                        if (_values.ContainsKey(paramType) && _values[paramType] != null)
                        {
                            ErrorLogger.addToLog("WebUpdatesManager Callback do FillAddressWithParams _values[paramValue] ", _values[paramType], LogLevel.Trace);
                            address = address.Insert(address.IndexOf(paramName) + paramName.Length + 1, _values[paramType]);
                            
                        }
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Creates the timer once with a 60-second interval and starts it on every call, so the
        /// countdown begins again with each Callback.
        /// </summary>
        private void AddTimeoutTimer()
        {
            if (m_timeoutTimer == null)
            {
                m_timeoutTimer = new Timer();
                m_timeoutTimer.Interval = 60 * 1000; // 1 min
                m_timeoutTimer.Elapsed += Timer_Elapsed;
            }
            m_timeoutTimer.Start();
        }

        private void Navigate(UpdatesArgument argument)
        {
            ErrorLogger.addToLog("WebUpdatesManager Navigate start ", string.Empty, LogLevel.Trace);
            string address = argument.Address;
            ErrorLogger.addToLog("WebUpdatesManager Navigate address ", address, LogLevel.Trace);
            if (String.IsNullOrEmpty(address))
            {
                ErrorLogger.addToLog("WebUpdatesManager Navigate String.IsNullOrEmpty(address) ", string.Empty, LogLevel.Trace);
                return;
            }

            // about:blank means nothing to load, so neither property changes.
            if (address.Equals("about:blank"))
            {
                ErrorLogger.addToLog("WebUpdatesManager Navigate address.Equals(about: blank) ", string.Empty, LogLevel.Trace);
                return;
            }

            if (_responceDataList != null && _responceDataList.ContainsKey(NEW_URL) && !string.IsNullOrEmpty(_responceDataList[NEW_URL]))
            {
                ErrorLogger.addToLog("WebUpdatesManager Navigate _responceDataList.ContainsKey(NEW_URL) && !string.IsNullOrEmpty(_responceDataList[NEW_URL]) ", address, LogLevel.Trace);

                ErrorLogger.addToLog("WebUpdatesManager Navigate NEW_URL ", NEW_URL, LogLevel.Trace);
                ErrorLogger.addToLog("WebUpdatesManager Navigate _responceDataList[NEW_URL] ", _responceDataList[NEW_URL], LogLevel.Trace);
                address = _responceDataList[NEW_URL];
            }
            else
            {
                ErrorLogger.addToLog("WebUpdatesManager Navigate _responceDataList NOT  ContainsKey(NEW_URL) && !string.IsNullOrEmpty(_responceDataList[NEW_URL]) ", address, LogLevel.Trace);
            }

            if (!address.StartsWith("http://") && !address.StartsWith("https://"))
            {
                ErrorLogger.addToLog("WebUpdatesManager Navigate !address.StartsWith(http://) && !address.StartsWith(https://) ", string.Empty, LogLevel.Trace);
                address = "http://" + address;
            }

            try
            {
                ErrorLogger.addToLog("WebUpdatesManager Navigate parameters ", argument.Parameters, LogLevel.Trace);
                // For example, parameters ending in QueryParameter={0} end in QueryParameter=info.
                string l_param = string.Format(argument.Parameters, "info");

                ErrorLogger.addToLog("WebUpdatesManager Navigate UpdatesParameters  start ", string.Empty, LogLevel.Trace);
                // The body is set before the source, so a listener reacting to UpdatesSource
                // already finds the matching parameters.
                UpdatesParameters = UTF8Encoding.UTF8.GetBytes(l_param);
                ErrorLogger.addToLog("WebUpdatesManager Navigate UpdatesParameters done ", string.Empty, LogLevel.Trace);

                ErrorLogger.addToLog("WebUpdatesManager Navigate UpdatesSource = address ", address, LogLevel.Trace);
                UpdatesSource = address;
            }
            catch (Exception exc)
            {
                 // A format error empties UpdatesSource and leaves the body as it was.
                 ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                UpdatesSource = string.Empty;
            }
        }

        /// <summary>
        /// Runs on the worker thread. It POSTs the parameters as a form body with the slot set to
        /// "connect", a 10-second timeout and redirects not followed. It returns whether any
        /// response arrived, regardless of the status code or the reply's content.
        /// </summary>
        private bool IsAddressValid(UpdatesArgument argument)
        {
            ErrorLogger.addToLog("WebUpdatesManager IsAddressValid  ", string.Empty, LogLevel.Trace);
            // An empty address skips the request and counts as no response.
            if (string.IsNullOrEmpty(argument.Address))
            {
                return false;
            }
            bool haveResponse = false;
            try
            {
                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid argument.Parameters connect ", argument.Parameters, LogLevel.Trace);
                string l_param = string.Format(argument.Parameters, "connect");

                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid argument.Address ", argument.Address, LogLevel.Trace);
                HttpWebRequest request = WebRequest.Create(argument.Address) as HttpWebRequest;
                request.Timeout = INTERVAL_FIRST;
                request.Method = "POST";
                // With redirects off, a 3xx reply comes back as a response here instead of being
                // followed.
                request.AllowAutoRedirect = false;

                 // Assigning UpdatesParameters here raises its change notification on the worker
                 // thread; Navigate later overwrites it with the "info" body.
                 UpdatesParameters = Encoding.UTF8.GetBytes(l_param);// Assign the data to post.

                request.ContentLength = UpdatesParameters.Length; // Specify the length of the data to post.
                request.ContentType = "application/x-www-form-urlencoded";  // Specify the content type.

                // Get a stream for writing the data.
                Stream dataStream = request.GetRequestStream();

                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid dataStream.Write(UpdatesParameters", string.Empty, LogLevel.Trace);
                // Write the data.
                dataStream.Write(UpdatesParameters, 0, UpdatesParameters.Length);
                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid dataStream.Close()", string.Empty, LogLevel.Trace);
                // Close the stream.
                dataStream.Close();

                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid wbReq.GetResponse", string.Empty, LogLevel.Trace);
                // Timeouts and error statuses that GetResponse raises as exceptions end in the
                // catch block, with haveResponse still false.
                HttpWebResponse response = (HttpWebResponse)request.GetResponse();
                 haveResponse = request.HaveResponse;
                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid haveresponse", haveResponse.ToString(), LogLevel.Trace);
                if(haveResponse && response.StatusCode != HttpStatusCode.OK)
                {
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid haveresponse", haveResponse.ToString(), LogLevel.Trace);
                                          
                }
                
                // Only 302 is handled here: the Location header plus '?' becomes the settings URL,
                // so the next Callback posts there and can still split at '?'. The reply body is
                // not parsed in this case.
                if(haveResponse && response.StatusCode == HttpStatusCode.Redirect)
                {
                    ErrorLogger.addToLog("WebUpdatesManager request was redirected to %s ", response.ResponseUri.ToString(), LogLevel.Trace);
                    _settings.UrlAddress = response.Headers.Get("Location") + "?";
                }
                else if (haveResponse && ReadHttpWebConnectionResponce(response))
                {
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid review responce ", string.Empty, LogLevel.Trace);
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.Count ", _responceDataList.Count.ToString(), LogLevel.Trace);
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid review responce ", string.Empty, LogLevel.Trace);
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.Count ", _responceDataList.Count.ToString(), LogLevel.Trace);
                    // Fewer than three pairs leave UpdatesData as it was. With three or more, a
                    // new SUpdatesData is filled from whichever of the three keys are present.
                    // Notify is true only for an exact, case-sensitive "yes" and false for any
                    // other value.
                    if (_responceDataList.Count >= 3)
                    {
                        ErrorLogger.addToLog("WebUpdatesManager IsAddressValid review responce ", string.Empty, LogLevel.Trace);
                        _updatesData = new SUpdatesData();
                        if (_responceDataList.ContainsKey(LATEST_VERSION))
                        {
                            ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.ContainsKey(LATEST_VERSION) ", string.Empty, LogLevel.Trace);
                            _updatesData.ManagerVersion = _responceDataList[LATEST_VERSION];
                        }
                        if (_responceDataList.ContainsKey(LATEST_URL))
                        {
                            ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.ContainsKey(LATEST_URL) ", string.Empty, LogLevel.Trace);
                            _updatesData.ManagerURL = _responceDataList[LATEST_URL];
                        }

                        if (_responceDataList.ContainsKey(LATEST_NOTIFY))
                        {
                            ErrorLogger.addToLog("WebUpdatesManager IsAddressValid_responceDataList.ContainsKey(LATEST_NOTIFY) ", string.Empty, LogLevel.Trace);
                            if (_responceDataList[LATEST_NOTIFY].Equals("yes"))
                            {
                                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList[LATEST_NOTIFY].Equals(yes) ", string.Empty, LogLevel.Trace);
                                _updatesData.Notify = true;
                            }
                            else
                            {
                                ErrorLogger.addToLog("WebUpdatesManager IsAddressValid !_responceDataList[LATEST_NOTIFY].Equals(yes) ", string.Empty, LogLevel.Trace);
                                _updatesData.Notify = false;
                            }
                        }
                    }
                    else
                    {
                        ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.Count ", _responceDataList.Count.ToString(), LogLevel.Trace);
                    }
                        
                }
                else
                {
                    // Reached when no response arrived or the body could not be read; UpdatesData
                    // is cleared.
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.Count < 3", _responceDataList.Count.ToString(), LogLevel.Trace);
                    _updatesData.Clear();
                    ErrorLogger.addToLog("WebUpdatesManager IsAddressValid _responceDataList.Count < 3", _responceDataList.Count.ToString(), LogLevel.Trace);
                }

                // A redirect or a non-OK status still returns true once a response arrived, which
                // lets RunWorkerCompleted navigate.
                response.Close();
                return haveResponse;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return haveResponse;
            }
        }

        /// <summary>
        /// Reads the body line by line as Windows-1252 text, keeping only lines with exactly one
        /// '='. The key is trimmed but the value is not, so "LatestManager = 3.1" yields key
        /// LatestManager and value " 3.1". Any exception returns false, including a repeated key
        /// rejected by Dictionary.Add, and pairs read before it stay in the list.
        /// </summary>
        private bool ReadHttpWebConnectionResponce(HttpWebResponse responce)
        {
            ErrorLogger.addToLog("WebUpdatesManager ReadHttpWebConnectionResponce  ", string.Empty, LogLevel.Trace);
            try
            {
                // The dictionary is emptied first, so a key such as NewURL from an earlier reply
                // does not carry over into the new one.
                if (_responceDataList == null)
                {
                    ErrorLogger.addToLog("WebUpdatesManager ReadHttpWebConnectionResponce  _responceDataList == null", string.Empty, LogLevel.Trace);
                    _responceDataList = new Dictionary<string, string>(4);
                }
                else 
                {
                    ErrorLogger.addToLog("WebUpdatesManager ReadHttpWebConnectionResponce   _responceDataList != null ", string.Empty, LogLevel.Trace);
                    _responceDataList.Clear();
                }

                Encoding l_windowsCodePage = System.Text.Encoding.GetEncoding(1252); // cp1252

                StreamReader result = new StreamReader(responce.GetResponseStream(), l_windowsCodePage);

                while (!result.EndOfStream)
                {
                    string[] elements = result.ReadLine().Split(VALUE_DELIMITER);
                    if (elements.Length == 2)
                    {
                        _responceDataList.Add(elements[0].Trim(), elements[1]);
                    }
                }

                result.Close();

                return true;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }
        }

        /// <summary>
        /// Treats the input as hundredths of a second and returns days rounded to three decimals.
        /// For example, 8640000 gives 86400 seconds, i.e. 1, and 12960000 gives 1.5. Zero or
        /// negative input is returned as its own string.
        /// </summary>
        private string GetSystemUpTime(double p_time)
        {
            try
            {
                if (p_time > 0)
                {
                    double tm = Math.Round((p_time / 100) / 3600 / 24, 3); //in days

                    return tm.ToString();
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }

            return p_time.ToString();
        }

        /// <summary>
        /// Maps the running Windows NT version to an OsTypes member and returns it as an int. Major
        /// 5 is split by minor 0, 1 or 2. Major 6 with minor 0 to 2 is split by whether the OS is
        /// 64-bit and whether the product type is 1, which picks the first member of each pair. Any
        /// other platform or version, or an exception, leaves unknown.
        /// </summary>
        private static int GetOsVersion()
        {
            OsTypes l_os_type = OsTypes.unknown;
            try
            {
                OperatingSystem l_os = Environment.OSVersion;
                int product_type = OSInfo.GetOsProductType();

                if (l_os.Platform == PlatformID.Win32NT)
                {
                    switch (l_os.Version.Major)
                    {
                        case 5:
                            {
                                if (l_os.Version.Minor == 0)
                                {
                                    l_os_type = OsTypes.win2000;
                                }
                                else if (l_os.Version.Minor == 1)
                                {
                                    l_os_type = OsTypes.winXP;
                                }
                                else if (l_os.Version.Minor == 2)
                                {
                                    l_os_type = OsTypes.winSrv2003;
                                }
                            }
                            break;

                        case 6:
                            {
                                if (Environment.Is64BitOperatingSystem)
                                {
                                    if (l_os.Version.Minor == 0)
                                    {
                                        l_os_type = (product_type == 1) ? OsTypes.win64_vista : OsTypes.win64_srv2008;
                                    }
                                    else if (l_os.Version.Minor == 1)
                                    {
                                        l_os_type = (product_type == 1) ? OsTypes.win64_seven : OsTypes.win64_srv2008R2;
                                    }
                                    else if (l_os.Version.Minor == 2)
                                    {
                                        l_os_type = (product_type == 1) ? OsTypes.win64_win8 : OsTypes.win64_srv2012;
                                    }
                                }
                                else
                                {
                                    if (l_os.Version.Minor == 0)
                                    {
                                        l_os_type = (product_type == 1) ? OsTypes.winVista : OsTypes.winSrv2008;
                                    }
                                    else if (l_os.Version.Minor == 1)
                                    {
                                        l_os_type = (product_type == 1) ? OsTypes.win7 : OsTypes.winSrv2008R2;
                                    }
                                    else if (l_os.Version.Minor == 2)
                                    {
                                        l_os_type = (product_type == 1) ? OsTypes.win8 : OsTypes.winSrv2012;
                                    }
                                }
                            }
                            break;
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            return (int)l_os_type;
        }

        /// <summary>
        /// A cancelled run shows the default page, and a null result, from DoWork returning early,
        /// changes nothing. Success hides the default page and calls Navigate. Failure shows the
        /// default page only for the first request, so later failed checks keep the current view.
        /// </summary>
        private void _worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                if (e.Cancelled)
                {
                    DefaultPageVisibility = true;

                }
                else
                {
                    if (e.Result == null)
                    {
                        return;
                    }
                    UpdatesResult result = (UpdatesResult)e.Result;
                    if (result.Result)
                    {
                        DefaultPageVisibility = false;
                        Navigate(result.Argument);
                    }
                    else
                    {
                        if (result.Argument.FirstTime)
                        {
                            DefaultPageVisibility = true;
                        }
                    }
                }
            }
            catch(Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

      

        /// <summary>
        /// Cancellation is checked only before the request starts; once IsAddressValid is running,
        /// the timer's CancelAsync has no effect and the request ends by its own timeout. The
        /// result pairs the outcome with the argument, so the completion handler gets the address
        /// and the first-time flag.
        /// </summary>
        private void _worker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                if ((sender as BackgroundWorker).CancellationPending)
                {
                    e.Cancel = true;
                }
                else
                {
                    if (e.Argument == null)
                    {
                        return;
                    }

                    UpdatesArgument l_argument = (UpdatesArgument)e.Argument;

                    if (IsAddressValid(l_argument))
                    {
                        e.Result = new UpdatesResult(true, l_argument);
                    }
                    else
                    {
                        e.Result = new UpdatesResult(false, l_argument);
                    }
                }
            }
            catch(Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        
        /// <summary>
        /// Raised on a thread-pool thread. Stopping the timer makes it fire once per Callback, and
        /// a cancel request only matters if DoWork has not yet passed its check.
        /// </summary>
        private void Timer_Elapsed(object sender, ElapsedEventArgs e)
        {
            try
            {
                if (m_timeoutTimer != null)
                {
                    m_timeoutTimer.Stop();
                }

                if (_worker != null && _worker.IsBusy)
                {
                    _worker.CancelAsync();
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        
        /// <summary>
        /// Setting it also sets BrowserVisibility to the opposite and raises change notifications
        /// for both, so the two are never true at once.
        /// </summary>
        public bool DefaultPageVisibility
        {
            get
            {
                return _displayDefaultPage;
            }
            set
            {
                _displayDefaultPage = value ;
                _browserVisibility = !value;
                OnPropertyChanged(() => DefaultPageVisibility);
                OnPropertyChanged(() => BrowserVisibility);
            }
        }

        public bool BrowserVisibility
        {
            get
            {
                return _browserVisibility;
            }
        }

        /// <summary>
        /// Only Navigate assigns it, and each assignment raises a change notification even when the
        /// value is unchanged.
        /// </summary>
        public string UpdatesSource
        {
            get
            {
                return _source;
            }
            private set
            {
                _source = value;
                OnPropertyChanged(() => UpdatesSource);
            }
        }

        /// <summary>
        /// Returns the current value. IsAddressValid replaces it after a reply with at least three
        /// pairs, so readers may need to fetch it again after a check.
        /// </summary>
        public SUpdatesData UpdatesData
        {
            get 
            {
                return _updatesData;
            }
        }

        /// <summary>
        /// Assigned on the worker thread by IsAddressValid and again by Navigate after the worker
        /// completes; each assignment raises a change notification.
        /// </summary>
        public byte[] UpdatesParameters
        {
            get
            {
                return _parameters;
            }
            private set
            {
                _parameters = value;
                OnPropertyChanged(() => UpdatesParameters);
            }
        }
    }
}
