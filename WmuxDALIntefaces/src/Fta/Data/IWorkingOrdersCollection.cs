/*
 * Defines the status messages of the working-orders exchange with a server and GPS devices, and
 * the attribute that gives each message its display text and color. It also declares the
 * collection contract that runs downloads, backups, resets and GPS time syncing.
 * ItemAttribute.GetTimedText passes its Text through Logger, which puts the local time in front.
 * Results reach callers through callbacks and the DownloadWorkingOrdersDone and ResetDone events,
 * and ConnectionStatus holds the state of the server link.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LogoFX.Async;
using LogoFX.Data;

namespace WmuxDALIntefaces.Fta.Data
{
    public enum WorkingOrderUploadEnum
    {
        /// <summary>
        /// Each member's ItemAttribute gives the text shown for it and a color, written either as a
        /// color name such as Red or as a #AARRGGBB hex string.
        /// </summary>
        [Item(Text: "Info", Color: "#FFE5E5E5")]
        InfoMessage,
        [Item(Text: "Connecting to the server", Color: "Black")]
        Connecting,
        [Item(Text: "Project was not found", Color: "Red")]
        ConnectionFailed_DeviceNameIsMissing,
        [Item(Text: "Server was not found", Color: "Red")]
        ConnectionFailed_ServerNotFound,
        [Item(Text: "Incorrect credentials", Color: "Red")]
        ConnectionFailed_DeviceNameIsIncorrect,
        [Item(Text: "Connection successful", Color: "Green")]
        ConnectedToServer,
        [Item(Text: "Logging in internal file system", Color: "Black")]
        LoggingInFileSystem,
        [Item(Text: "Working Orders Reset", Color: "Black")]
        Reseting,
        [Item(Text: "Downloading..", Color: "Black")]
        Downloading,
        [Item(Text: "Starting Project..", Color: "Black")]
        Starting,
        [Item(Text: "Project started successfully", Color: "Green")]
        SuccessfullyFinished,
        [Item(Text: "Downloading Error", Color: "Red")]
        ConnectionFailed_IncorrectObject,
        [Item(Text: "Connection Unsuccessful. Check server connectivity.", Color: "Red")]
        ConnectionFailed_UnknownError,
        [Item(Text: "Syncing GPS devices with time of working day", Color: "Black")]
        SyncingGPSTime,
        [Item(Text: "Loading backup", Color: "Black")]
        LoadingGPSDataBackup,
        [Item(Text: "GPS last working orders downloaded", Color: "Black")]
        LoadingGPSDataBackupSuccessful,
        [Item(Text: "Error getting GPS last working orders", Color: "Red")]
        LoadingGPSDataBackupFailes,
        [Item(Text: "GPS Devices were synced", Color: "Black")]
        GpsSyncSuccessful,
        [Item(Text: "Can't Sync GPS devices. Make sure GPS Independent Time application is loaded and ready.", Color: "Red")]
        GpsSyncFailed,
        [Item(Text: "Exchanging with server", Color: "Black")]
        UploadData,
        [Item(Text: "Building files", Color: "Black")]
        BuildData,
        [Item(Text: "Backuping files", Color: "Black")]
        BackupData,
        [Item(Text: "Backup success", Color: "Green")]
        BackupDataSuccessful,
        [Item(Text: "GPS Offset not Selected. Press Preferences and try again.", Color: "Red")]
        SelectOffsetError,
    }

    /// <summary>
    /// The constructor parameters are named Text and Color, so usages can be written with named
    /// arguments, as Item(Text: ..., Color: ...). No AttributeUsage is declared, so the language
    /// defaults apply.
    /// </summary>
    public class ItemAttribute : Attribute
    {
        public ItemAttribute(string Text, string Color)
        {
            this.Text = Text;
            this.Color = Color;
        }

        public string Text { get; set; }
        public string Color { get; set; }
        /// <summary>
        /// Returns Text with the current local time in front, e.g. Text "Downloading.." at 09:05:03
        /// gives "09:05:03 Downloading..". Each call reads the clock again, so two calls can return
        /// different strings.
        /// </summary>
        public string GetTimedText()
        {
            return Logger.GetTimedMessage(Text);
        }
    }

    /// <summary>
    /// State of the connection to the working-orders server.
    /// </summary>
    public enum WorkingOrdersStatus
    {
        /// <summary>
        /// NotConnected is first and so is 0, the default value of a WorkingOrdersStatus field that
        /// was never set.
        /// </summary>
        NotConnected,
        Connecting,
        Connected,
        ConnectionFailed,
    }

    /// <summary>
    /// Time stamps the status texts of the working-orders exchange.
    /// </summary>
    internal static class Logger
    {
        public static string GetTimedMessage(string message)
        {
            // HH is the 24-hour hour with a leading zero. The colons in the format become the
            // current culture's time separator, so the prefix follows the machine's culture.
            return DateTime.Now.ToString("HH:mm:ss") + " " + message;
        }
    }

    public interface IWorkingOrderData
    {
        string FileName { get; }
        string Message { get; }
        WorkingOrderUploadEnum State { get; }
    }
    public partial interface IWorkingOrdersCollection
    {
        /// <summary>
        /// Raised with the downloaded working-order records, each holding a file name, a message
        /// and its WorkingOrderUploadEnum state.
        /// </summary>
        event Action<List<IWorkingOrderData>> DownloadWorkingOrdersDone;
        event System.Action ResetDone;

        /// <summary>
        /// This is a settable delegate, not an event, so assigning it replaces any earlier handler
        /// instead of adding one.
        /// </summary>
        Action GpsSyncSuccessDelegate { get; set; }

        WorkingOrdersStatus ConnectionStatus { get; }

        /// <summary>
        /// BackupBasics, ConnectionCheckOnly and ValidateUserData take the same server credentials
        /// (username, password, folder, domain) and answer through a ResultCallback of IUIResponse.
        /// </summary>
        void BackupBasics(ResultCallback<IUIResponse> callback, string username,
            string password, string folder, string domain);

        void ConnectionCheckOnly(ResultCallback<IUIResponse> callback, string username,
            string password, string folder, string domain);

        void GetIsGpsSyncReady(Action<IUIResponse> callback);

        void GetIsGpsSyncedVerification(Action<IUIResponse> callback);

        void GetLocalFilesList(Action<IUIResponse> callback);

        void GetPathOfFilesUploaded(Action<IUIResponse> callback);

        void GetWorkingOrderStatus(ResultCallback<IUIResponse> callback);

        ObservableCollection<IWorkingOrderData> WorkingOrdersList { get; }

        /// <summary>
        /// IsGpsOffsetSelected and IsGpsSynced answer on return, unlike the callback-based
        /// GetIsGpsSyncReady and GetIsGpsSyncedVerification.
        /// </summary>
        bool IsGpsOffsetSelected();

        bool IsGpsSynced();

        void LoadLatestWorkingOrder(Action<bool> callback);

        void ResetGpsDevices();

        void SetGPSTimeWorkOrderData();

        void SetGpsTime(string date, string time, Action<bool> callback);

        void ShowGpsRequestMessage(Action<IUIResponse> callback);

        void ShowLoadMultipleWindowsMessage(Action<IUIResponse> callback);

        void ShowSelectWorkingOrderMessage(Action<IUIResponse> callback);

        void StartDownloadWorkingOrders(ResultCallback<IUIResponse> callback);

        void StartGpsBackup(Action<IUIResponse> callback);

        /// <summary>
        /// Takes two callbacks: a plain one for the GPS step and a separate ResultCallback for the
        /// working-orders download.
        /// </summary>
        void StartGpsDownload(Action<IUIResponse> callback,
            ResultCallback<IUIResponse> downloadWorkingOrdersCallback); 

        void StartGpsRequestService(Action<IUIResponse> callback,
            bool resetWorkingOrder);

        void StartGpsSyncAndDownload(Action<IUIResponse> callback);

        void StartResetingWorkingOrder();

        void ValidateUserData(ResultCallback<IUIResponse> callback, 
            string username, string password, string folder, string domain);
    }
}
