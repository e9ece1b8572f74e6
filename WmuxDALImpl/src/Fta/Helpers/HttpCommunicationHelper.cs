/*
 * Moves data to and from the field server over HTTP. A GET downloads the project's working orders
 * and saves them to a local file, and multipart POSTs upload the result files found in the results
 * folder. CheckFilesToSend keeps an attempt count per result file and uploads one file at a time,
 * choosing the least-tried one. UploadFileToServer reports the outcome through a callback, and
 * OnOploadResultReceived deletes accepted files and moves on to the next. Both URLs are built by
 * filling placeholders in a template. Upload values come from the parsed result file name, and
 * download values come from the shared data service. Responses are handled in task continuations,
 * so callbacks run off the caller's thread.
 */
namespace WmuxDALImpl.Fta.Helpers
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Linq;
    using System.Net;
    using System.Net.Http;
    using System.Net.NetworkInformation;
    using Caliburn.Micro;
    using WmuxCommonCS;
    using WmuxDALImpl.Classes.Fta.Helpers;
    using WmuxDALIntefaces.Fta;
    using WmuxDALIntefaces.Fta.Data;

    /// <summary>
    /// The http communication helper.
    /// </summary>
    public class HttpCommunicationHelper
    {
        /// <summary>
        /// The post url
        /// </summary>
        private const string POST_URL = "http://{ServerUrl}/{ServerType}/api/WorkingOrders?workingOrderType={workingOrderType}&projectID={projectID}&workingOrderID={workingOrderID}&majorInterfaceVersion={majorInterfaceVersion}&minorInterfaceVersion={minorInterfaceVersion}&hostName={hostName}";

        /// <summary>
        /// The get url
        /// </summary>
        private const string GET_URL = "http://{ServerUrl}/{ServerType}/api/WorkingOrders?workingOrderType={workingOrderType}&projectID={projectID}&lastUpdated={lastUpdated}&hostName={hostName}&majorInterfaceVersion={majorInterfaceVersion}&minorInterfaceVersion={minorInterfaceVersion}&clientVersion={clientVersion}";

        /// <summary>
        /// The server url: host (and port) of the field server, from the app setting "ftaserverhost".
        /// </summary>  
        private static readonly string SERVER_URL = GlobalMethods.GetAppSettingsKey("ftaserverhost");

        /// <summary>
        /// The live server url
        /// </summary>
        private const string LIVE_SERVER = "RsyncServer";

        /// <summary>
        /// The test server url
        /// </summary>
        private const string TEST_SERVER = "RsyncServerTest";

        /// <summary>
        /// The password for the packet transmission process
        /// </summary>
        public const string PASSWORD = "<PASSWORD>";

        /// <summary>
        /// The communication exception
        /// </summary>
        private const string COMMUNICATION_EXCEPTION = "Communication Exception - no connection to server";

        /// <summary>
        /// The shared data service
        /// </summary>
        private readonly IFtaSharedDataService _sharedData;

        /// <summary>
        /// The upload files with status
        /// </summary>
        private readonly Dictionary<string, int> _uploadFilesWithStatus;

        /// <summary>
        /// The is in process
        /// </summary>
        private bool _isInProcess;

        /// <summary>
        /// The currentuploading file
        /// </summary>
        private string _currentUploadingFile;

        /// <summary>
        /// Gets or sets a value indicating whether the is order updated.
        /// </summary>
        /// <value>
        /// The is order updated.
        /// </value>
        internal bool IsOrderUpdated { get; set; }

        /// <summary>
        /// The dictionary lock object
        /// </summary>
        private readonly object _dictLockObj = new object();

        /// <summary>
        /// Initializes a new instance of the <see cref="HttpCommunicationHelper" /> class.
        /// </summary>
        public HttpCommunicationHelper()
        {
            // The shared data service supplies the folders, project ID, versions and host name
            // used throughout. It is resolved once, so it must be registered in the IoC container
            // before construction.
            this._sharedData = IoC.Get<IFtaSharedDataService>();
            // Maps a result file name (not a full path) to the number of upload attempts started
            // for it. The map is filled and trimmed by CheckFilesToSend.
            this._uploadFilesWithStatus = new Dictionary<string, int>();
        }

        /// <summary>
        /// Uploads the file to server.
        /// </summary>
        /// <param name="file">The file.</param>
        /// <param name="finalAction">The final action.</param>
        internal void UploadFileToServer(string file, Action<bool> finalAction)
        {
            ErrorLogger.addToLog(string.Format("WinTouch: Result file upload - ({0}).", file), string.Empty, LogLevel.Info);
            // The file argument is a bare name. The full path is rebuilt from the results folder,
            // and the same bare name is later used to delete the file.
            string tempfullFileName = Path.Combine(this._sharedData.ResultsPath, file);
            var mem = new MemoryStream();
            var fileStream = new FileStream(tempfullFileName, FileMode.Open);
            fileStream.CopyTo(mem);
            // The stream is rewound after being copied, so the StreamContent below sends the file
            // from its first byte.
            fileStream.Position = 0;
            var message = new HttpRequestMessage();
            var content = new MultipartFormDataContent();

            string fileName = Path.GetFileName(tempfullFileName);
            content.Add(new StreamContent(fileStream), "content.stream", fileName);
            // The URL parameters come from the file name. A name that cannot be parsed yields null
            // here.
            string fileUrl = this.GenerateUploadPostRequest(tempfullFileName);
            if (string.IsNullOrEmpty(fileUrl))
            {
                ErrorLogger.AddToLog("No URL was created from file name - file will be removed", string.Empty);
                fileStream.Dispose();

                //Unknow file type - we should delete it               
                if (finalAction != null)
                {
                    // Passing true makes OnOploadResultReceived delete a file whose name cannot be
                    // turned into a URL. This keeps it from being picked again on every scan. The
                    // callback runs synchronously in this case, before the method returns.
                    finalAction(true);
                }
                return;
            }

            ErrorLogger.addToLog(string.Format("WinTouch: Result file URL - ({0}).", fileUrl), string.Empty, LogLevel.Info);
            HttpLogHelper.AddToHttpLog(string.Format("Try to send result file ({0})", file));
            message.Method = HttpMethod.Post;
            message.Content = content;
            message.RequestUri = new Uri(fileUrl);
            var client = new HttpClient();

            // The request is asynchronous: this method returns at once, and the result reaches
            // finalAction from a continuation. Reading task.Result rethrows a failed send, for
            // example when there is no connection. The catch below turns that into
            // finalAction(false).
            client.SendAsync(message).ContinueWith((task) =>
                {
                    try
                    {
                        task.Result.Content.ReadAsStreamAsync().ContinueWith(
                            (res) =>
                            {
                                try
                                {
                                    using (var reader = new StreamReader(res.Result))
                                    {
                                        var answ = false;
                                        string reasonmessage = reader.ReadToEnd();
                                        // Only the status code decides success; the body is read
                                        // only for logging and the update hint. OK counts as
                                        // accepted. If the body contains "Update Recommended", the
                                        // shared flag is also raised.
                                        if (task.Result.StatusCode == HttpStatusCode.OK)
                                        {
                                            answ = true;
                                            if (reasonmessage.Contains("Update Recommended"))
                                            {
                                                this._sharedData.SwuRecommended = true;
                                            }
                                        }
                                        else
                                        {
                                            // A 500 response is also counted as accepted. The
                                            // callback then deletes the file just as for OK. Every
                                            // other status reports false and keeps the file for a
                                            // later attempt.
                                            if (task.Result.StatusCode == HttpStatusCode.InternalServerError)
                                            {
                                                answ = true;
                                            }
                                        }

                                        // The sound plays only when the upload was counted as
                                        // accepted.
                                        if (answ)
                                        {
                                            SoundHelper.PlayOutputSound();
                                        }

                                        // The callback is invoked before the result is logged.
                                        // Anything it does, such as starting the next upload,
                                        // happens before these log lines are written.
                                        if (finalAction != null)
                                        {
                                            finalAction(answ);
                                        }

                                        ErrorLogger.addToLog(string.Format("WinTouch: Result file upload result to server - ({0}).", reasonmessage), string.Empty, LogLevel.Info);
                                        HttpLogHelper.AddToHttpLog(answ ? String.Format("File uploaded successfully ({0})", file) : String.Format("Problem to upload file ({0}) - Reason: {1}.", file, task.Result.StatusCode));
                                    }
                                }
                                catch (Exception ex)
                                {
                                    ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                                    // A failure while reading or handling the response body is
                                    // reported as not accepted, so the file stays for a later
                                    // attempt.
                                    if (finalAction != null)
                                    {
                                        finalAction(false);
                                    }
                                }
                            });
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                        if (finalAction != null)
                        {
                            finalAction(false);
                        }
                    }
                });
        }

        /// <summary>
        /// Sends the HTTP request to server.
        /// </summary>
        /// <param name="orderStatusCallBack">The order status call back.</param>
        public void SendHttpRequestToServer(Action<WorkingOrderDownloadStatus> orderStatusCallBack)
        {
            // The query always asks for PropertyValidation orders changed since the last update
            // stamp held in shared data.
            string tempfullUrl = this.GenerateWorkingOrderRequest();
            ErrorLogger.AddToLog(tempfullUrl);
            var message = new HttpRequestMessage();
            message.Method = HttpMethod.Get;
            message.RequestUri = new Uri(tempfullUrl);
            HttpLogHelper.AddToHttpLog("Sending request to server");
            var client = new HttpClient();
            // As with uploads, the request runs asynchronously. A failed send surfaces when
            // task.Result is read, and the catch below reports ConnectionFailed.
            client.SendAsync(message).ContinueWith((task) =>
                {
                    try
                    {
                        task.Result.Content.ReadAsStreamAsync().ContinueWith(
                            (taskReader) =>
                            {
                                // The status starts as ConnectionFailed. It keeps that value for
                                // any status code that UpdateConnectivityToServer does not accept
                                // as a server reply; for example, a 404 is reported as
                                // ConnectionFailed.
                                WorkingOrderDownloadStatus status = WorkingOrderDownloadStatus.ConnectionFailed;
                                var statusCode = task.Result.StatusCode;
                                string message1 = string.Empty;
                                // On OK the body is the orders file and is saved. For any other
                                // code the body is read as a text message, which
                                // RetrieveDownloadStaus checks for a project error.
                                if (statusCode == HttpStatusCode.OK)
                                {
                                    this.StoreReceivedOrdersFile((MemoryStream)taskReader.Result);
                                }
                                else
                                {
                                    message1 = this.ReadMessageFromServer((MemoryStream)taskReader.Result);
                                }

                                if (this.UpdateConnectivityToServer(task.Result.StatusCode))
                                {
                                    status = this.RetrieveDownloadStaus(statusCode, task.Result.ReasonPhrase, message1);
                                    HttpLogHelper.AddToHttpLog(string.Format("Response from server received ({0})", status.ToString()));
                                }

                                // The callback receives exactly one status per request, from this
                                // continuation or from the catch below.
                                if (orderStatusCallBack != null)
                                {
                                    orderStatusCallBack(status);
                                }
                            });
                    }
                    catch (Exception ex)
                    {
                        ErrorLogger.addToLog(ex.Message, ex.StackTrace);
                        ErrorLogger.AddToLog(COMMUNICATION_EXCEPTION);
                        HttpLogHelper.AddToHttpLog("No Connection to server");
                        if (orderStatusCallBack != null)
                        {
                            orderStatusCallBack(WorkingOrderDownloadStatus.ConnectionFailed);
                        }
                    }
                });
        }

        /// <summary>
        /// Reads the message from server.
        /// </summary>
        /// <param name="memoryStream">The memory stream.</param>
        /// <returns>
        /// Operation result readable message
        /// </returns>
        private string ReadMessageFromServer(MemoryStream memoryStream)
        {
            // Reads the whole remaining stream as text with StreamReader's default encoding
            // detection.
            StreamReader reader = new StreamReader(memoryStream);
            return reader.ReadToEnd();
        }

        /// <summary>
        /// Retrieves the status of the download.
        /// </summary>
        /// <param name="statusCode">The status code.</param>
        /// <param name="reasonPhrase">The reason phrase.</param>
        /// <param name="message">The message from the server.</param>
        /// <returns>Download</returns>
        private WorkingOrderDownloadStatus RetrieveDownloadStaus(HttpStatusCode statusCode, string reasonPhrase, string message)
        {
            string reason = string.Format("WinTouch Server communication status: ({0}) - {1} (Reason phrase: {2})", statusCode, message, reasonPhrase);
            ErrorLogger.AddToLog(reason);
            Console.WriteLine(reason);
            // Codes without a case below stay UnknownError. Example: a 500 whose body contains
            // "ProjectNotFound" maps to IncorrectProjectIdFound, and any other 500 maps to
            // ServerInternalProblem.
            WorkingOrderDownloadStatus status = WorkingOrderDownloadStatus.UnknownError;
            switch (statusCode)
            {
                case HttpStatusCode.NotModified:
                    status = WorkingOrderDownloadStatus.LastUpdateStamp;
                    break;
                case HttpStatusCode.NoContent:
                    status = WorkingOrderDownloadStatus.NoMatchingCriterion;
                    break;
                case HttpStatusCode.InternalServerError:
                    status = message.Contains("ProjectNotFound") ? WorkingOrderDownloadStatus.IncorrectProjectIdFound : WorkingOrderDownloadStatus.ServerInternalProblem;
                    break;
                // Partial Content and Unsupported Media Type both mean the received file is not
                // usable.
                case HttpStatusCode.PartialContent:
                case HttpStatusCode.UnsupportedMediaType:
                    status = WorkingOrderDownloadStatus.IncorrectFile;
                    break;
                case HttpStatusCode.OK:
                    status = WorkingOrderDownloadStatus.Sucess;
                    break;
            }

            // The upgrade hint is taken from the reason phrase, whatever the status code. The
            // upload path instead checks the body for "Update Recommended".
            if (reasonPhrase.Contains("UpgradeRecommended"))
            {
                this._sharedData.SwuRecommended = true;
            }

            return status;
        }

        /// <summary>
        /// Updates the connectivity to server.
        /// </summary>
        /// <param name="state">The state.</param>
        /// <returns>Result</returns>
        private bool UpdateConnectivityToServer(HttpStatusCode state)
        {
            // Lists the status codes that count as an actual reply from the server. Only for these
            // does SendHttpRequestToServer map the code to a download status; any other code is
            // reported as ConnectionFailed.
            switch (state)
            {
                case HttpStatusCode.OK:
                case HttpStatusCode.NoContent:
                case HttpStatusCode.PartialContent:
                case HttpStatusCode.NotModified:
                case HttpStatusCode.InternalServerError:
                    return true;
                default:
                    return false;
            }
        }

        /// <summary>
        /// Stores the received orders file.
        /// </summary>
        /// <param name="stream">The stream.</param>
        private void StoreReceivedOrdersFile(MemoryStream stream)
        {
            // The orders file is named after the project, so project 42 gives "42.wo" in the
            // working-orders folder. Each download replaces the previous file for that project.
            string orderFileName = string.Format("{0}.wo", this._sharedData.ProjectId);
            string filepath = Path.Combine(this._sharedData.WorkingOrdersPath, orderFileName);
            if (File.Exists(filepath))
            {
                File.Delete(filepath);
            }

            byte[] bytes = stream.ToArray();
            using (var fs = File.Create(filepath))
            {
                fs.Write(bytes, 0, bytes.Length);
                fs.Flush();
                fs.Close();
            }

            // Raised so other code in the assembly can see that a new orders file was written.
            // This class never clears it.
            this.IsOrderUpdated = true;
        }

        /// <summary>
        /// Generates the working order request URL.
        /// </summary>
        /// <returns>Url</returns>
        private string GenerateWorkingOrderRequest()
        {
            int pid = _sharedData.ProjectId;
            int majorInterfaceVersion = _sharedData.MajorVersion;
            int minorInterfaceVersion = _sharedData.MinorVersion;
            int clientVersion = _sharedData.ClientVersion;
            string lastUpdated = _sharedData.LastUpdateFromServer;
            string  hostName = _sharedData.HostName; 
            // A registry flag chooses the test or live server path segment. The host itself always
            // comes from the "ftaserverhost" app setting.
            string appType = FtaRegistryReaderHelper.TestServerRedirectionIsAtive() ? TEST_SERVER : LIVE_SERVER;
            // Each placeholder is filled by plain string replacement, and the values are inserted
            // as they are.
            string url = GET_URL.Replace("{ServerUrl}", SERVER_URL)
                .Replace("{ServerType}", appType)
                .Replace("{workingOrderType}", OrderTypes.PropertyValidation.ToString())
                .Replace("{projectID}", pid.ToString())
                .Replace("{lastUpdated}", lastUpdated)
                .Replace("{majorInterfaceVersion}", majorInterfaceVersion.ToString())
                .Replace("{minorInterfaceVersion}", minorInterfaceVersion.ToString())
                .Replace("{clientVersion}", clientVersion.ToString())
                .Replace("{hostName}", hostName);
            return url;
        }

        /// <summary>
        /// Generates the upload post request.
        /// </summary>
        /// <param name="file">The file name.</param>
        /// <returns>URL</returns>
        private string GenerateUploadPostRequest(string file)
        {
            bool success;
            FileNameParcerdData data = this.TryParceFileName(file, out success);
            // Only a null result stops the upload; the success flag is not checked here.
            if (data == null)
            {
                ErrorLogger.AddToLog("WinTouch ERROR: Unable to upload file on server ({0}).", file);
                return null;
            }

            int workingOrderId = data.Woid;
            int pid = data.Pid;
            int majorInterfaceVersion = data.Major;
            int minorInterfaceVersion = data.Minor;
            string hostName = data.Host;
            FtaModes orderType = data.OrderType;
            bool isServerRedirected = FtaRegistryReaderHelper.TestServerRedirectionIsAtive();
            // The same registry flag as the download request decides between the test and live
            // path segments.
            string appType = isServerRedirected ? TEST_SERVER : LIVE_SERVER;

            string url = POST_URL.Replace("{ServerUrl}", SERVER_URL)
                .Replace("{ServerType}", appType)
                .Replace("{workingOrderType}", orderType.ToString())
                .Replace("{projectID}", pid.ToString())
                .Replace("{workingOrderID}", workingOrderId.ToString())
                .Replace("{majorInterfaceVersion}", majorInterfaceVersion.ToString())
                .Replace("{minorInterfaceVersion}", minorInterfaceVersion.ToString())
                .Replace("{hostName}", hostName);
            return url;
        }

        /// <summary>
        /// Tries the parce file name.
        /// </summary>
        /// <param name="fullFileName">Full name of the file.</param>
        /// <param name="success">if set to <c>true</c> [success].</param>
        /// <returns>Parced file name  parts</returns>
        private FileNameParcerdData TryParceFileName(string fullFileName, out bool success)
        {
            // Split on "_", the name must have at least six parts, read in order as work order ID,
            // project ID, major version, minor version, host and order type. Example:
            // "5_3_1_0_HOST_2_x.gz" gives Woid 5, Pid 3, Major 1, Minor 0, Host "HOST" and
            // OrderType (FtaModes)2. Any part after the sixth is ignored.
            success = false;
            var result = new FileNameParcerdData();
            try
            {
                string separator = "_";

                string fileName = Path.GetFileName(fullFileName);
                // Path.GetFileName returns null only for a null path.
                if (fileName == null)
                {
                    return null;
                }

                string[] parts = fileName.Split(separator[0]);
                //Formate  WOID_PID_MJRVRSN_MIRVRSN_SERIAL_STGTYPE_TMSTMP.jvts.gz == 111_1_2_2_MC058415_1_20140423100258.jvts.gz
                if (parts.Count() < 6)
                {
                    ErrorLogger.AddToLog(string.Format("Result File ({0}) have incorrect name", fileName), string.Empty);
                    return null;
                }

                int val;
                // Any of the four leading numeric parts that fails to parse makes the whole name
                // unusable, and null is returned.
                if (int.TryParse(parts[0], out val))
                {
                    result.Woid = val;
                }
                else
                {
                    return null;
                }

                if (int.TryParse(parts[1], out val))
                {
                    result.Pid = val;
                }
                else
                {
                    return null;
                }

                if (int.TryParse(parts[2], out val))
                {
                    result.Major = val;
                }
                else
                {
                    return null;
                }

                if (int.TryParse(parts[3], out val))
                {
                    result.Minor = val;
                }
                else
                {
                    return null;
                }

                // The host part is taken as text without any check.
                result.Host = parts[4];

                // A non-numeric order type does not reject the name. OrderType then keeps its
                // default value, the FtaModes member equal to 0.
                if (int.TryParse(parts[5], out val))
                {
                    result.OrderType = (FtaModes)val;
                }

                success = true;

                return result;
            }
            catch (Exception ex)
            {
                // If an exception is thrown, the partly filled result is returned and success
                // stays false.
                ErrorLogger.AddToLog(ex.Message, ex.StackTrace);
            }

            return result;
        }

        /// <summary>
        /// Checks the files to send.
        /// </summary>
        internal void CheckFilesToSend()
        {
            // Skips the scan while an upload is in progress, so only one file is in flight at a
            // time. The flag is cleared again by OnOploadResultReceived or when there is nothing
            // to send.
            if (this._isInProcess)
            {
                return;
            }

            this._isInProcess = true;

            // Adds each new file in the results folder with an attempt count of 0. Files already
            // tracked keep their count.
            foreach (string fileName in Directory.GetFiles(this._sharedData.ResultsPath).ToList())
            {
                string fName = Path.GetFileName(fileName);

                if (!this._uploadFilesWithStatus.ContainsKey(fName))
                {
                    lock (this._dictLockObj)
                    {
                        this._uploadFilesWithStatus.Add(fName, 0);
                    }
                }
            }

            // Drops entries whose file no longer exists. This keeps the attempt map in step with
            // the folder.
            lock (this._dictLockObj)
            {
                foreach (string key in this._uploadFilesWithStatus.Keys.ToList())
                {
                    if (!File.Exists(Path.Combine(this._sharedData.ResultsPath, key)))
                    {
                        this._uploadFilesWithStatus.Remove(key);
                    }
                }
            }

            if (this._uploadFilesWithStatus.Any())
            {
                // Picks the file with the fewest attempts and counts this attempt before starting.
                // Example: with a.gz at 1 failed try and b.gz new at 0, b.gz is sent and goes to
                // 1. The next scan then chooses between two files at 1, so repeated failures on
                // one file do not block the others.
                this._currentUploadingFile = this._uploadFilesWithStatus.OrderBy(entry => entry.Value).First().Key;
                this._uploadFilesWithStatus[this._currentUploadingFile]++;
                try
                {
                    // Only exceptions thrown synchronously before the request is sent land in this
                    // catch, for example when the file cannot be opened. They clear the busy flag
                    // so a later call can try again.
                    this.UploadFileToServer(this._currentUploadingFile, this.OnOploadResultReceived);
                }
                catch (Exception ex)
                {
                    ErrorLogger.AddToLog("WinTouch ERROR: Unable to upload file on server ({0}). Exception: \n{1}\n\n{2}", this._currentUploadingFile, ex.Message, ex.StackTrace);
                    this._isInProcess = false;
                }
            }
            else
            {
                this._isInProcess = false;
            }
        }

        /// <summary>
        /// Called when [oploadresult received].
        /// </summary>
        /// <param name="success">if set to <c>true</c> [success].</param>
        private void OnOploadResultReceived(bool success)
        {
            // Success means the server accepted the file, or the name could not be turned into a
            // URL. In both cases the file is no longer tracked and is deleted from the results
            // folder.
            if (success)
            {
                lock (this._dictLockObj)
                {
                    this._uploadFilesWithStatus.Remove(this._currentUploadingFile);
                }

                File.Delete(Path.Combine(this._sharedData.ResultsPath, this._currentUploadingFile));
                this._isInProcess = false;
                // After a success the next pending file is started right away. This continues
                // until the folder is empty or an upload fails.
                this.CheckFilesToSend();
            }
            else
            {
                // After a failure nothing is retried here. The file stays with its raised attempt
                // count until the next external call to CheckFilesToSend.
                this._isInProcess = false;
            }
        }
    }

    /// <summary>
    /// The file name parcerd data (helper)  
    /// </summary>
    internal class FileNameParcerdData
    {
        /// <summary>
        /// Gets or sets the woid.
        /// </summary>
        /// <value>
        /// The woid.
        /// </value>
        public int Woid { get; set; }

        /// <summary>
        /// Gets or sets the PID.
        /// </summary>
        /// <value>
        /// The PID.
        /// </value>
        public int Pid { get; set; }

        /// <summary>
        /// Gets or sets the major.
        /// </summary>
        /// <value>
        /// The major.
        /// </value>
        public int Major { get; set; }

        /// <summary>
        /// Gets or sets the minor.
        /// </summary>
        /// <value>
        /// The minor.
        /// </value>
        public int Minor { get; set; }

        /// <summary>
        /// Gets or sets the host.
        /// </summary>
        /// <value>
        /// The host.
        /// </value>
        public string Host { get; set; }

        /// <summary>
        /// Gets or sets the type of the order.
        /// </summary>
        /// <value>
        /// The type of the order.
        /// </value>
        public FtaModes OrderType { get; set; }
    }
}
