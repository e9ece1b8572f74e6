/*
 * Runs the selected diagnostic items one after another and keeps their status up to date for the
 * UI. StartCollectData resets every item, opens the diagnostics output file and enters
 * CollectData. CollectData starts one item's asynchronous collection and is called again from that
 * item's callback, so items never run side by side. The static IsCanceled and IsEmptyData flags
 * and the static CPE list are shared with the items, which read and set them while they work. A
 * run ends when the list is used up or a cancel is seen, and clearing IsCollectDataInProcess then
 * closes the output file.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using WmuxDALIntefaces;
using LogoFX.Data;
using LogoFX.Async;
using WmuxCommonCS;
using Caliburn.Micro;

namespace WmuxDALImpl
{
    /// <summary>
    /// Base class for Site Manager for all BTSs
    /// Collect:
    /// 1.Site Configuration from all the managed BTSs and the connected CPEs
    /// 2.Site Configuration Details from all the managed BTSs and the connected CPEs
    /// 3.BTS Alarms and Events from Site Handler History
    /// 4.s/w and firmware files versions
    /// </summary>
    abstract class DiagnosticManagerBase : Model, IDiagnosticManager
    {
        #region Consts

        /// <summary>
        /// Log formats written around each step; {0} takes the item's Name.
        /// </summary>
        const string DATA_CALLBACK_RECEAVED = "############# Data CallBack Received {0} #############";
        const string REENTER = "############# Re-enter - Not selected Item {0} #############";
        const string GET_DATA = "############# Get Data for {0} #############";
        const string ALL_FINISHED = "############# All Items are finished #############";
        #endregion

        #region Data Members

        /// <summary>
        /// Index of the next item CollectData will take; once an item is taken, the item being
        /// worked on sits at _itemCounter - 1.
        /// </summary>
        int _itemCounter = 0;
        /// <summary>
        /// Backing field of IsCollectDataInProcess; it is true while a run is under way.
        /// </summary>
        bool _isCollectDataFinished = false;
        /// <summary>
        /// Static, so every manager and item shares one device list; the site item reads entry 0 as
        /// its main device.
        /// </summary>
        protected static List<IDiagnosticDevice> _desiredCpesList;
        protected List<IDiagnosticItem> _diagnosticItems;

        #endregion Data Members

        #region Properties

        internal static List<IDiagnosticDevice> DesiredCpesList { get { return _desiredCpesList; } set { _desiredCpesList = value; } }
        public event EventHandler OnDispose;

        #endregion

        #region Public Data Members

        public bool AtLeastOneSelected
        {
            get 
            {
                // A manager whose item list is not set counts as having nothing selected.
                if (_diagnosticItems != null)
                    return _diagnosticItems.Any(a => a.IsSelected);
                return false; 
            }
        }

        /// <summary>
        /// Set this when Canceled by User
        /// </summary>
        public static bool IsCanceled { get; set; }

        /// <summary>
        /// Set this when at leat one item has no data 
        /// </summary>
        public static bool IsEmptyData { get; set; }

        public string Delimeter { get; set; }

        public bool IsCollectDataInProcess
        {
            get
            {
                return _isCollectDataFinished;
            }
            // Clearing the flag closes the shared file writer, so every path that ends a run
            // (finish, cancel, Dispose, CreateDiagnosticData) also closes the output file.
            protected set
            {
                _isCollectDataFinished = value;
                if (value == false)
                {
                    if (DiagnosticItemBase._fileWriter != null)
                        DiagnosticItemBase._fileWriter.CloseFile();
                }
                OnPropertyChanged(() => IsCollectDataInProcess);
            }
        }

        /// <summary>
        /// Only raises the shared flag; the item in flight keeps running until the next place
        /// IsCanceled is checked, in CollectData or inside the item.
        /// </summary>
        public void StopCollectData()
        {
            IsCanceled = true;
        }

        /// <summary>
        /// Needs _diagnosticItems to be set, because ClearPreviosStates and ForEach walk it, and
        /// Dispose leaves it null. Flags are reset before the file is opened and before the first
        /// item starts.
        /// </summary>
        public void StartCollectData()
        {
            _itemCounter = 0;
            ClearPreviosStates();
            IsCanceled = false;
            IsCollectDataInProcess = true;
            IsEmptyData = false;
            // A null or empty Delimeter leaves each item's own delimiter as it is.
            if (String.IsNullOrEmpty(Delimeter) == false)
            {
                _diagnosticItems.ForEach(a => 
                    {
                        a.Delimeter = Delimeter;
                    });
            }

            // The file is opened before the first item runs, so the items' writes have a target.
            string filePath = IoC.Get<IRuntimeSettings>().DiagnosticsFilePath; 
            DiagnosticItemBase._fileWriter.OpenFile(filePath, String.Empty, false);
            CollectData();
        }

        #endregion Public Data Members

        #region Public Virtual Methods

        /// <summary>
        /// Resets the cancel flag and ends any run, which also closes the output file through the
        /// IsCollectDataInProcess setter.
        /// </summary>
        public virtual void CreateDiagnosticData(ResultCallback<IDiagnosticData> callback)
        {
            IsCanceled = false;
            IsCollectDataInProcess = false;
        }

       
        #endregion

        #region Private Methods

        void CollectData()
        {
            // While IsEmptyData is set, the item at _itemCounter - 1, the one that just reported,
            // is overwritten as N/A, even after its callback set OK or Error.
            if (IsEmptyData == true)
            {
                _diagnosticItems[_itemCounter - 1].Status = "N/A";
            }
            // Stop check. With 3 items, the call after the third callback sees _itemCounter 3 > 2
            // and stops; with an empty list, 0 > -1 stops at once.
            if (IsCanceled || _itemCounter > _diagnosticItems.Count - 1)
            {
                if (IsCollectDataInProcess == true)
                    IsCollectDataInProcess = false;
                // On cancel, the last item taken is marked Canceled; the Count guard keeps an
                // empty list from being indexed.
                if (IsCanceled && _diagnosticItems.Count > 0)
                    _diagnosticItems[_itemCounter - 1].Status = "Canceled";
                GlobalMethods.Log(ALL_FINISHED, true);
                return;
            }
            var currentItem = _diagnosticItems[_itemCounter];
            ++_itemCounter;

            if (currentItem.IsSelected == true)
            {
                currentItem.Status = "Processing";
                GlobalMethods.Log(String.Format(GET_DATA, currentItem.Name), true);
                // The callback keeps the chain going: it records the outcome and calls CollectData
                // for the next item, so the next item starts only after this one answers.
                currentItem.CollectDataFromDevices((e) =>
                {
                    // A false Responce is taken as a general failure, and a set Error supplies its
                    // own description; otherwise the item is OK.
                    if (e.Responce == false) // General Error
                    {
                        currentItem.Errors = "General Error";
                        currentItem.Status = "Error";
                    }
                    else if (e.Error != null) // Specified Error
                    {
                        currentItem.Errors = e.Error.Description;
                        currentItem.Status = "Error";
                    }
                    else
                    {
                        currentItem.Status = "OK";
                    }
                    GlobalMethods.Log(String.Format(DATA_CALLBACK_RECEAVED, currentItem.Name), true);
                    CollectData();
                }
                );
            }
            else
            {
                // Unselected items are skipped by calling straight on to the next index, and their
                // cleared status stays empty.
                GlobalMethods.Log(String.Format(REENTER, currentItem.Name), true);
                CollectData();
            }
        }

        void ClearPreviosStates()
        {
            foreach (var item in _diagnosticItems)
            {
                item.Errors = null;
                item.Status = String.Empty;
            }
        }

        /// <summary>
        /// Lets a device state machine abort the run: an Abort transition sets the same flag as
        /// StopCollectData, and other event IDs are ignored.
        /// </summary>
        protected void StateMachineTransitionCompletedHandler(object sender, TransitionCompletedEventArgs e)
        {
            var stateMachineEventId = (BtsEventID)(e.EventID);
            switch (stateMachineEventId)
            {
                case (BtsEventID.Abort):
                    IsCanceled = true;
                    break;
            }

        }
        #endregion

        #region IDisposable Members

        /// <summary>
        /// Subscribers hear OnDispose before teardown. The run is then ended, which closes the
        /// file, and both lists are emptied and nulled. The CPE list is static, so this empties it
        /// for every instance.
        /// </summary>
        public void Dispose()
        {
            if (OnDispose != null)
                OnDispose(this, new EventArgs());            
            IsCollectDataInProcess = false;
            if (_desiredCpesList != null)
            {
                _desiredCpesList.Clear();
                _desiredCpesList = null;
            }
            if (_diagnosticItems != null)
            {
                _diagnosticItems.Clear();
                _diagnosticItems = null;
            }
        }

        #endregion
    }
}
