/*
 * Wraps a deserialized ProjectWorkingOrders as an IWorkingOrdersCollection. The constructor copies
 * both order lists, and the download, reset and listing methods work on those held orders and on
 * WorkingOrdersList. Answers go out through callbacks, mostly wrapped by Response in a UIResponse
 * with no error status. Server checks and backups answer with the not-available message. GPS
 * methods answer false, a message or GpsSyncFailed, or do nothing.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using LogoFX.Async;
using WmuxCommonCS;
using WmuxDALCommon;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Fta.Data;


namespace WmuxDALImpl.Fta.Data
{
   public class WorkingOrdersCollection : IWorkingOrdersCollection
    {
        public List<IWorkingOrder> SiteWalkWorkingOrders { get; private set; }

        public List<IWorkingOrder> CommissioningWorkingOrders { get; private set; }

        /// <summary>
        /// Copies references into new lists. Orders added to the source lists later do not appear
        /// here, but the WorkingOrder objects themselves are shared.
        /// </summary>
        public WorkingOrdersCollection(ProjectWorkingOrders orders)
        {
            SiteWalkWorkingOrders = new List<IWorkingOrder>();
            CommissioningWorkingOrders = new List<IWorkingOrder>();

            orders.CommissioningWorkingOrders.ForEach(
                a => this.CommissioningWorkingOrders.Add(a)
                );

            orders.SiteWalkWorkingOrders.ForEach(
                a => this.SiteWalkWorkingOrders.Add(a)
                );
        }

        // The members below come from the second half of IWorkingOrdersCollection (the working-order
        // exchange and the GPS time sync of the field tool). Nothing in the program calls them: the
        // orders reach this object through FtaProcessController's HTTP exchange, and no GPS time
        // device is attached, so server and GPS requests answer that they are not available here.

        private const string NotAvailableHere = "Not available here: working orders come from the FTA server through the process controller, and no GPS time device is attached.";
        /// <summary>
        /// Created once and only cleared or refilled, so bindings to WorkingOrdersList keep seeing
        /// the same instance.
        /// </summary>
        private readonly ObservableCollection<IWorkingOrderData> _workingOrdersList = new ObservableCollection<IWorkingOrderData>();

        public event Action<List<IWorkingOrderData>> DownloadWorkingOrdersDone;
        public event Action ResetDone;

        public Action GpsSyncSuccessDelegate { get; set; }

        /// <summary>
        /// Has a private setter that nothing in this class assigns, so GetWorkingOrderStatus
        /// reports the enum's default value.
        /// </summary>
        public WorkingOrdersStatus ConnectionStatus { get; private set; }

        public ObservableCollection<IWorkingOrderData> WorkingOrdersList { get { return _workingOrdersList; } }

        /// <summary>Lists the held orders (site walk first), raises DownloadWorkingOrdersDone and answers with the list.</summary>
        public void StartDownloadWorkingOrders(ResultCallback<IUIResponse> callback)
        {
            // Rebuilt from scratch on each call, so repeated downloads do not duplicate entries.
            // Each entry is named after its small cell and marked SuccessfullyFinished.
            _workingOrdersList.Clear();
            foreach (var order in SiteWalkWorkingOrders.Concat(CommissioningWorkingOrders))
                _workingOrdersList.Add(new WorkingOrderData(order.SmallCellName, WorkingOrderUploadEnum.SuccessfullyFinished));
            // The event and the callback receive a copy, so later clears of the observable list do
            // not change what they got. Each is skipped when null.
            var list = _workingOrdersList.ToList();
            if (DownloadWorkingOrdersDone != null)
                DownloadWorkingOrdersDone(list);
            if (callback != null)
                callback(new AsyncResponceEventArgs<IUIResponse>(Response(list)));
        }

        /// <summary>User name, password, folder and domain must all be given.</summary>
        public void ValidateUserData(ResultCallback<IUIResponse> callback, string username, string password, string folder, string domain)
        {
            // An empty string fails the same as null, so a blank domain gives the error response
            // with no exception attached.
            bool valid = new[] { username, password, folder, domain }.All(a => !string.IsNullOrEmpty(a));
            callback(valid ? new AsyncResponceEventArgs<IUIResponse>(Response(true))
                           : new AsyncResponceEventArgs<IUIResponse>("User name, password, folder and domain are all required.", null));
        }

        public void ConnectionCheckOnly(ResultCallback<IUIResponse> callback, string username, string password, string folder, string domain)
        {
            // Answers with the not-available message and a NotSupportedException; no connection is
            // attempted.
            callback(new AsyncResponceEventArgs<IUIResponse>(NotAvailableHere, new NotSupportedException()));
        }

        public void BackupBasics(ResultCallback<IUIResponse> callback, string username, string password, string folder, string domain)
        {
            callback(new AsyncResponceEventArgs<IUIResponse>(NotAvailableHere, new NotSupportedException()));
        }

        public void GetWorkingOrderStatus(ResultCallback<IUIResponse> callback)
        {
            callback(new AsyncResponceEventArgs<IUIResponse>(Response(ConnectionStatus)));
        }

        /// <summary>The names of the orders listed so far.</summary>
        public void GetLocalFilesList(Action<IUIResponse> callback)
        {
            // Reflects only what the last StartDownloadWorkingOrders call listed. After a reset,
            // or before any download, it answers with an empty list.
            callback(Response(_workingOrdersList.Select(a => a.FileName).ToList()));
        }

        public void GetPathOfFilesUploaded(Action<IUIResponse> callback)
        {
            callback(Response(new List<string>()));
        }

        /// <summary>True when the collection holds any order.</summary>
        public void LoadLatestWorkingOrder(Action<bool> callback)
        {
            // Checks the held order lists, not WorkingOrdersList, so it stays true after a reset.
            callback(SiteWalkWorkingOrders.Any() || CommissioningWorkingOrders.Any());
        }

        /// <summary>Empties the listed orders and raises ResetDone.</summary>
        public void StartResetingWorkingOrder()
        {
            // Clears only the listed entries. The held orders remain, so a later download lists
            // them again.
            _workingOrdersList.Clear();
            if (ResetDone != null)
                ResetDone();
        }

        /// <summary>
        /// The GPS queries in this class return false, and the GPS actions without a callback do
        /// nothing.
        /// </summary>
        public bool IsGpsOffsetSelected() { return false; }

        public bool IsGpsSynced() { return false; }

        public void ResetGpsDevices() { }

        public void SetGPSTimeWorkOrderData() { }

        public void SetGpsTime(string date, string time, Action<bool> callback) { callback(false); }

        public void GetIsGpsSyncReady(Action<IUIResponse> callback) { callback(Response(false)); }

        public void GetIsGpsSyncedVerification(Action<IUIResponse> callback) { callback(Response(false)); }

        public void ShowGpsRequestMessage(Action<IUIResponse> callback) { callback(Response(NotAvailableHere)); }

        public void ShowLoadMultipleWindowsMessage(Action<IUIResponse> callback) { callback(Response(NotAvailableHere)); }

        public void ShowSelectWorkingOrderMessage(Action<IUIResponse> callback) { callback(Response(NotAvailableHere)); }

        /// <summary>
        /// This and the other StartGps methods answer GpsSyncFailed without contacting any device.
        /// </summary>
        public void StartGpsBackup(Action<IUIResponse> callback) { callback(Response(WorkingOrderUploadEnum.GpsSyncFailed)); }

        public void StartGpsDownload(Action<IUIResponse> callback, ResultCallback<IUIResponse> downloadWorkingOrdersCallback)
        {
            callback(Response(WorkingOrderUploadEnum.GpsSyncFailed));
        }

        public void StartGpsRequestService(Action<IUIResponse> callback, bool resetWorkingOrder)
        {
            // When asked, the reset runs first, so ResetDone fires before the failure answer.
            if (resetWorkingOrder)
                StartResetingWorkingOrder();
            callback(Response(WorkingOrderUploadEnum.GpsSyncFailed));
        }

        public void StartGpsSyncAndDownload(Action<IUIResponse> callback) { callback(Response(WorkingOrderUploadEnum.GpsSyncFailed)); }

        private static IUIResponse Response(object data)
        {
            // Wraps any payload with fixed no-community, no-interrupt and ERR_NO_ERROR settings,
            // so even not-available messages carry a no-error status.
            return new UIResponse(data, GlobalConsts.eCommunityType.CommunityNone, BLConsts.eMPBLInterrupts.None, "0", GlobalConsts.ErrorStatusSNMP.ERR_NO_ERROR);
        }

        /// <summary>
        /// Read-only entry for WorkingOrdersList whose Message is the state's enum name.
        /// </summary>
        private class WorkingOrderData : IWorkingOrderData
        {
            public WorkingOrderData(string fileName, WorkingOrderUploadEnum state)
            {
                FileName = fileName;
                State = state;
                Message = state.ToString();
            }

            public string FileName { get; private set; }
            public string Message { get; private set; }
            public WorkingOrderUploadEnum State { get; private set; }
        }
    }
}
