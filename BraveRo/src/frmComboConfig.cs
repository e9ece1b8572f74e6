/*
 * Lets the user pick a frequency band for one site or for both ends of a link, writes the choice
 * to the units, then switches operation mode and resets them while a progress window runs. On load
 * it asks the business layer for combo band data, and the table is built once the local site, or
 * both sites, report the BLComboBands stage. OK writes the band, shows a progress form and starts
 * a worker that polls until the band-change events have been handled or the work is cancelled. The
 * worker then reports progress once, which resets the units on the UI thread, and its completion
 * closes the dialog. Per-site progress is tracked in two ComboSite objects that the event handlers
 * and the OK button share.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Text;
using System.Threading;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo
{
    public partial class frmComboConfig : FormEx
    {
        #region Constants
        /// <summary>
        /// Milliseconds the worker sleeps after the band change has finished and before it reports
        /// progress, which triggers the reset.
        /// </summary>
        private const int BEFORE_RESET_TIMEOUT = 5000;
        /// <summary>
        /// Milliseconds the worker sleeps after the reset has been requested and before it
        /// completes.
        /// </summary>
        private const int AFTER_RESET_TIMEOUT = 2000;
        /// <summary>
        /// Passed to the progress form together with its message; the form raises TimedOut when
        /// this runs out, and that cancels the worker.
        /// </summary>
        private const int PROCESS_TIMEOUT = 10;

        /// <summary>
        /// Values written to a site's OperationMode by PerformSwitchOverOperations and compared
        /// against its current mode there; 1 is Active.
        /// </summary>
        private const ushort OPERATION_MODE_ACTIVE = 1;
        /// <summary>
        /// Set when switching is not allowed and the site was active or aligning.
        /// </summary>
        private const ushort OPERATION_MODE_BLOCKED = 2;
        /// <summary>
        /// Set when the HSS operating state is Error, and for a slave site that was neither active
        /// nor aligning.
        /// </summary>
        private const ushort OPERATION_MODE_SUSPENDED = 3;
        /// <summary>
        /// Only compared against, never written: an aligning site is treated like an active one
        /// when switching is not allowed.
        /// </summary>
        private const ushort OPERATION_MODE_ALIGNMENT = 4;
        /// <summary>
        /// Set on both sites, or the local one, when the chosen band's operation is InactiveMode.
        /// </summary>
        private const ushort OPERATION_MODE_STANDBY = 5;
        #endregion Constants

        #region Fields
        /// <summary>
        /// True when only the local site is handled; it decides which reflectors are read and
        /// written, which handlers are attached and which community events are awaited.
        /// </summary>
        private bool m_isLocalOnly;
        /// <summary>
        /// Per-site flags: Udated marks that band data arrived, Started that a band write
        /// succeeded, Finished that the operation-finished event came. SwitchOperation copies the
        /// chosen row's value.
        /// </summary>
        private ComboSite m_localComboSite;
        /// <summary>
        /// Same flags for the far site; only used when m_isLocalOnly is false.
        /// </summary>
        private ComboSite m_remoteComboSite;
        /// <summary>
        /// Non-null only from a confirmed OK until CloseForm; FinishWork checks it before
        /// converging and cancelling.
        /// </summary>
        private ProgressFrm m_progressBar;
        /// <summary>
        /// Created in the constructor but its handlers are attached in AddHandlers on load and
        /// removed in KillWorker from Dispose.
        /// </summary>
        private BackgroundWorker m_worker;
        /// <summary>
        /// Set on the UI thread once the switchover writes succeed and polled by the worker's loop;
        /// the worker clears it again after reading it.
        /// </summary>
        private bool m_changeBandFinished;
        /// <summary>
        /// When true the OK button is disabled each time the table is rebuilt, so the dialog only
        /// shows bands.
        /// </summary>
        private bool m_readOnly;
        #endregion Fields

        #region Event Handler
        /// <summary>
        /// Raised from the progress handler after each successful unit reset, once per site, with
        /// the community that was reset.
        /// </summary>
        public delegate void ResetEventHandler(GlobalConsts.eCommunityType p_community);
        public event ResetEventHandler ResetExecuted;
        #endregion Event Handler

        #region Properties
        /// <summary>
        /// True only when the local and remote product ids both support combo frequency band ids;
        /// when true, bands on the two ends are matched by FreqId instead of by band id.
        /// </summary>
        private bool ComboFreqBandIdSupported
        {
            get
            {
                // Both local and remote must support comboFreqBandId
                if (Link.LocalProductId.ComboFreqBandIdSupported && Link.RemoteProductId.ComboFreqBandIdSupported) 
                {      
                    return true; // both of them support comboFreqBandId
                }
                else
                {
                    return false; // One or both of them does not support comboFreqBandId
                }
            }
        }
        #endregion Properties

        #region Constructors & Destructors
        /// <summary>
        /// The worker is configured here but not started; nothing is fetched until the Load event.
        /// </summary>
        public frmComboConfig(bool p_isLocalOnly, bool p_readOnly)
        {
            InitializeComponent();
            // Runs after InitializeComponent because it works on the controls that call creates.
            UIMethods.ApplyCultureToForm(this);

            m_readOnly = p_readOnly;
            m_isLocalOnly = p_isLocalOnly;
            m_changeBandFinished = false;
            m_localComboSite = new ComboSite();
            m_remoteComboSite = new ComboSite();

            // Progress reporting is needed because the reset is driven from ProgressChanged, and
            // cancellation because timeouts, failures and disconnects stop the worker through
            // CancelAsync.
            m_worker = new BackgroundWorker();
            m_worker.WorkerReportsProgress = true;
            m_worker.WorkerSupportsCancellation = true;

        }
        #endregion Constructors & Destructors

        #region Methods

        /// <summary>
        /// Called once from the Load handler; the remote reflector is only watched when the link is
        /// handled, so local-only mode never waits for remote data.
        /// </summary>
        private void AddHandlers()
        {
            Link.LocalSiteReflector.DataUpdated += LocalSiteReflector_DataUpdated;

            if (!m_isLocalOnly)
            {
                Link.RemoteSiteReflector.DataUpdated += RemoteSiteReflector_DataUpdated;
            }

            // State-machine transitions deliver disconnect notices and the per-site
            // ComboBandOperationFinished events that drive the switchover.
            Link.LinkManager.BLStateMachine.TransitionCompleted += new TransitionCompletedEventHandler(BLStateMachine_TransitionCompleted);
            m_worker.DoWork += new DoWorkEventHandler(m_worker_DoWork);
            m_worker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(m_worker_RunWorkerCompleted);
            m_worker.ProgressChanged += new ProgressChangedEventHandler(m_worker_ProgressChanged);
        }

        /// <summary>
        /// Removes the remote handler even in local-only mode, which is harmless because removing a
        /// handler that was never added leaves a C# event unchanged. Called from CloseForm, Dispose
        /// and before the units are reset.
        /// </summary>
        private void RemoveHandlers()
        {
            if (Link.LinkManager != null)
            {
                Link.LocalSiteReflector.DataUpdated -= LocalSiteReflector_DataUpdated;
                Link.RemoteSiteReflector.DataUpdated -= RemoteSiteReflector_DataUpdated;
                Link.LinkManager.BLStateMachine.TransitionCompleted -= new TransitionCompletedEventHandler(BLStateMachine_TransitionCompleted);
            }
        }

        /// <summary>
        /// Detaches the worker handlers and drops the worker; after this FinishWork and the timeout
        /// handler would fail on the null field, so it is only reached from Dispose.
        /// </summary>
        private void KillWorker()
        {
            if (m_worker != null)
            {
                m_worker.DoWork -= new DoWorkEventHandler(m_worker_DoWork);
                m_worker.RunWorkerCompleted -= new RunWorkerCompletedEventHandler(m_worker_RunWorkerCompleted);
                m_worker.ProgressChanged -= new ProgressChangedEventHandler(m_worker_ProgressChanged);
                m_worker.Dispose();
                m_worker = null;
            }
        }  

        /// <summary>
        /// Fills the radio list from the band data. In local-only mode the local list is used as it
        /// is; otherwise the two sites' lists are merged. Only bands whose AdminState is true get a
        /// row. The finally block always re-enables the form and restores the cursor that the Load
        /// handler set, whether or not building succeeded, and the method always returns true.
        /// </summary>
        private bool InitComboInfoTable()
        {
            try
            {
                SortedList<string, BLConsts.SComboInfo> list = null;
                // Stays true in local-only mode, so the local site's own product band is always
                // marked as default there.
                bool isCommonDefault = true;
                // Refresh rebuilds the table, so earlier rows and radio buttons are cleared first.
                if (lstComboInfo.Items.Count > 0)
                {
                    lstComboInfo.clearListview(true);
                }

                if (m_isLocalOnly)
                {
                    list = Link.LocalSiteReflector.ComboInfoList;
                }
                else
                {
                    list = BuildComboInfoData(Link.LocalSiteReflector.ComboInfoList, Link.RemoteSiteReflector.ComboInfoList);

                    isCommonDefault = IsCommonDefault();
                }

                if ((list != null) && (list.Count > 0))
                {
                    string installFreq = String.Empty;
                    foreach (BLConsts.SComboInfo bandObj in list.Values)
                    {
                        // Divides the stored value by one million and keeps three decimals; for
                        // example 5800000 becomes "5.800", shown under the GHz column.
                        installFreq = String.Format("{0:0.000}", Convert.ToDouble(bandObj.InstallFreq) / 1000000);
                        if (bandObj.AdminState)
                        {
                            // The default marker is added only when both ends agree on a default
                            // and the band id equals the local ProductID.
                            if (isCommonDefault && bandObj.Id.Equals(Link.LocalSiteReflector.ProductID))
                            {
                                ListViewMakeRow("", bandObj, bandObj.Description + " (default)", installFreq);
                            }
                            else
                            {
                                ListViewMakeRow("", bandObj, bandObj.Description, installFreq);
                            }
                        }
                    }

                    // Radio buttons are added after all rows exist so each row gets one;
                    // CurrentState then selects the row of the band in use, or -1 when the sites
                    // differ.
                    lstComboInfo.HighlightChecked = true;
                    lstComboInfo.AddRadioButtons();
                    lstComboInfo.CurrentState = GetCurrentBandIndex();
                    if (m_isLocalOnly)
                    {
                        clblNotification.Text = String.Format(GlobalResource.frmComboMsg_LOCAL_SOURCE, Link.LocalSiteReflector.Name);
                    }
                    else
                    {
                        clblNotification.Text = String.Format(GlobalResource.frmComboMsg_LINK_SOURCE, Link.LocalSiteReflector.Name, Link.RemoteSiteReflector.Name);
                    }
                    //Font and size treatment
                    FontAndSizeTreatment();
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
            finally
            {
                // Runs even after an exception, so a failed build still leaves the dialog usable.
                EnableForm(true);

                // Read-only mode disables OK after EnableForm has just enabled every control.
                if (m_readOnly)
                {
                    btnOK.Enabled = false;
                }

                //SSID validation
                SSIDValidation();

                // Ends the wait cursor set in the Load handler.
                Cursor.Current = Cursors.Default;
            }
            return true;
        }

        /// <summary>
        /// Decides whether the two ends share the same default band. With FreqId support both
        /// sites' own product ids must appear in their band lists and map to the same FreqId; a
        /// missing id on either side counts as no common default. Without it the two product ids
        /// themselves must be equal.
        /// </summary>
        private bool IsCommonDefault()
        {
            bool isCommonDefault = true;
            var localProdId = Link.LocalSiteReflector.ProductID;
            var remoteProdId = Link.RemoteSiteReflector.ProductID;
            //If both (local and remote) support comboFreqBandId then compare both frequenceIds
            if (ComboFreqBandIdSupported)
            {
                // if both comboInfoLists contain the particular prodId 
                if (Link.LocalSiteReflector.ComboInfoList.ContainsKey(localProdId) && 
                    Link.RemoteSiteReflector.ComboInfoList.ContainsKey(remoteProdId))
                {
                    //Compare freq
                    if (!Link.LocalSiteReflector.ComboInfoList[localProdId].FreqId.Equals(Link.RemoteSiteReflector.ComboInfoList[remoteProdId].FreqId))
                    {
                        isCommonDefault = false;
                    }
                }
                else //If the particular prodId is not found in atleast one comboInfoList
                {
                    isCommonDefault = false;
                }
            }
            else //Does not support comboFreqBandId
            {
                //Compare prodIds
                if (!localProdId.Equals(remoteProdId))
                {
                    isCommonDefault = false;
                }              
            }

            return isCommonDefault;
        }


        /// <summary>
        /// Merges two band lists into the bands both ends share. It walks the shorter list (the
        /// local one when the counts are equal) and looks each entry up in the other, by FreqId
        /// when both support it or by the same key otherwise. A null list on either side gives an
        /// empty result, and an exception stops the merge and returns what was added so far.
        /// </summary>
        private SortedList<string, BLConsts.SComboInfo> BuildComboInfoData(SortedList<string, BLConsts.SComboInfo> p_localList,
                                                                           SortedList<string, BLConsts.SComboInfo> p_remoteList)
        {
            SortedList<string, BLConsts.SComboInfo> resultList = new SortedList<string, BLConsts.SComboInfo>();
            try
            {
                if ((p_localList != null) && (p_remoteList != null))
                {
                    if (p_localList.Count <= p_remoteList.Count)
                    {
                        foreach (string key in p_localList.Keys)
                        {
                            bool found = false;
                            string resultKey = key;
                             
                            //If both (local and remote) support comboFreqBandId then compare both frequenceIds
                            if (ComboFreqBandIdSupported)
                            {
                                // The search takes the first remote entry with this FreqId and its
                                // Id then serves as the key into the remote list.
                                string freqId = p_localList[key].FreqId;
                                foreach (BLConsts.SComboInfo info in p_remoteList.Values)
                                {
                                    if (freqId.Equals(info.FreqId))
                                    {
                                        found = true;
                                        resultKey = info.Id;
                                        break;
                                    }
                                }
                            }
                            else // If both (local and remote) does not support comboFreqBandId then compare both prodIds
                            {
                                if (p_remoteList.ContainsKey(key))
                                {
                                    found = true;
                                }  
                            }

                            if (found)
                            {
                                // The local entry is kept when both AdminStates agree or the local
                                // one is disabled, otherwise the remote, disabled entry is kept.
                                // So a merged entry is enabled only if both ends are: local true,
                                // remote false gives the remote entry with false, and the band
                                // gets no row.
                                if (p_localList[key].AdminState == p_remoteList[resultKey].AdminState || p_localList[key].AdminState == false)
                                {
                                    // A second local entry matching the same key makes Add throw,
                                    // which ends the merge through the catch below.
                                    resultList.Add(key, p_localList[key]);
                                }
                                else
                                {
                                    resultList.Add(resultKey, p_remoteList[resultKey]);
                                }
                            }
                        }
                    }
                    else
                    {
                        // Mirror of the branch above with the roles swapped: keys come from the
                        // remote list and resultKey names the matching local entry.
                        foreach (string key in p_remoteList.Keys)
                        {
                            bool found = false;
                            string resultKey = key;

                            //If both (local and remote) support comboFreqBandId then compare both frequenceIds
                            if (ComboFreqBandIdSupported)
                            {
                                string freqId = p_remoteList[key].FreqId;
                                foreach (BLConsts.SComboInfo info in p_localList.Values)
                                {
                                    if (freqId.Equals(info.FreqId))
                                    {
                                        found = true;
                                        resultKey = info.Id;
                                        break;
                                    }
                                }
                            }
                            else // If both (local and remote) does not support comboFreqBandId then compare both prodIds
                            {
                                if (p_localList.ContainsKey(key))
                                {
                                    found = true;
                                }  
                            }

                            if (found)
                            {
                                // Same rule as in the first branch, so the result does not depend
                                // on which list was shorter.
                                if (p_localList[resultKey].AdminState == p_remoteList[key].AdminState || p_localList[resultKey].AdminState == false)
                                {
                                    resultList.Add(resultKey, p_localList[resultKey]);
                                }
                                else
                                {
                                    resultList.Add(key, p_remoteList[key]);
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }

            return resultList;
        }

        /// <summary>
        /// Adds a row whose Tag holds the band object; GetCurrentBandIndex, SetBand and the OK
        /// handler read the band back from that Tag. Each extra string becomes a sub-item in order.
        /// </summary>
        private void ListViewMakeRow(string item_title, BLConsts.SComboInfo l_bandObj, params string[] subitem_titles)
        {
            try
            {
                ListViewItem item = lstComboInfo.Items.Add(item_title);
                item.Tag = l_bandObj;
                // Lets sub-items keep their own colours instead of taking the row's style.
                item.UseItemStyleForSubItems = false;
                if (subitem_titles.Length != 0)
                {
                    for (int index = subitem_titles.GetLowerBound(0);
                        index <= subitem_titles.GetUpperBound(0); index++)
                    {
                        item.SubItems.Add(subitem_titles[index]);
                    }
                }
                else
                {
                    // With no sub-item texts the row is drawn in control grey with one empty
                    // sub-item.
                    item.BackColor = SystemColors.Control;
                    item.SubItems.Add(String.Empty, SystemColors.WindowText, SystemColors.Control, null);
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }

        }

        /// <summary>
        /// Shrinks the table to fit its rows and shortens the notification label to fit its width.
        /// It relies on at least one row existing, because the first row's height sets the size.
        /// The Graphics object is created here and disposed in the finally block.
        /// </summary>
        private void FontAndSizeTreatment()
        {
            Graphics g = CreateGraphics();

            StringBuilder tempNotificationText = new StringBuilder(clblNotification.Text);
            try
            {
                // The panel height before resizing; the form later shrinks by the difference.
                int formHeight = lstComboInfo.Parent.Height;
                foreach (ListViewItem it in lstComboInfo.Items)
                {
                    it.Font = new System.Drawing.Font("Tahoma", 8.75F);
                }
                g.MeasureString(lstComboInfo.Font.Name, lstComboInfo.Font);
                // Panel height is one row's height times the row count plus 1.7 rows for the
                // header and margin. For example rows 17 pixels high and 3 rows give 17 × 4.7 =
                // 79.9, cast to 79; from 196 that shrinks the form by 117.
                lstComboInfo.Parent.Height = (int)(lstComboInfo.Items[0].Bounds.Height * (lstComboInfo.Items.Count + 1.7));
                lstComboInfo.Height = lstComboInfo.Parent.Height;
                Height -= (formHeight - lstComboInfo.Parent.Height);

                // Measured width of the full text; the two-pixel offset is kept as slack on each
                // comparison.
                int originalLabelTextWidth = Convert.ToInt32(g.MeasureString(clblNotification.Text, clblNotification.Font).Width);
                int sizeOffset = 2;
                float dotsWidth = g.MeasureString("...", clblNotification.Font).Width;

                if (clblNotification.Width < originalLabelTextWidth + sizeOffset)
                {
                    // Drops one character at a time from the end until the remaining text plus the
                    // width of "..." plus the offset fits inside the label.
                    while (clblNotification.Width < (g.MeasureString(tempNotificationText.ToString(), clblNotification.Font).Width + dotsWidth + sizeOffset))
                    {
                        tempNotificationText.Remove(tempNotificationText.Length - 1, 1); // Trim
                    }

                    tempNotificationText.Append("...");
                    // The tooltip keeps the full text, since the label only shows the shortened
                    // one.
                    toolTipNotify.SetToolTip(clblNotification, clblNotification.Text.Trim());
                    clblNotification.Text = tempNotificationText.ToString().Trim();
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
            finally
            {
                g.Dispose();
                g = null;
                tempNotificationText = null;
            }
        }

        /// <summary>
        /// Finds the row of the band currently in use. It returns -1 when the two ends run
        /// different bands, compared by FreqId with FreqId support or by their SwitchSubBand ids
        /// without it, which is the same value the designer gives CurrentState before any table is
        /// built. When no row matches, or anything throws, it returns 0, the first row.
        /// </summary>
        private int GetCurrentBandIndex()
        {
            int index = 0;
            try
            {
                // Despite its name this holds the FreqId of the local site's current band; a
                // SwitchSubBand missing from the band list throws here and gives 0.
                string currLocalProdId = Link.LocalSiteReflector.ComboInfoList[Link.LocalSiteReflector.SwitchSubBand].FreqId;
                if (!m_isLocalOnly)
                {
                    if (ComboFreqBandIdSupported)
                    {
                        string currRemoteProdId = Link.RemoteSiteReflector.ComboInfoList[Link.RemoteSiteReflector.SwitchSubBand].FreqId;
                        if (!currLocalProdId.Equals(currRemoteProdId))
                        {
                            return -1;
                        }
                    }
                    else
                    {
                        if (!Link.LocalSiteReflector.SwitchSubBand.Equals(Link.RemoteSiteReflector.SwitchSubBand))
                        {
                            return -1;
                        }
                    }
                }
                 

                foreach (ListViewItem item in lstComboInfo.Items)
                {
                    //If both (local and remote) support comboFreqBandId then compare both frequenceIds and switchband will be displayed according to freqId
                    if (ComboFreqBandIdSupported && !m_isLocalOnly)
                    {
                        if (((BLConsts.SComboInfo)item.Tag).FreqId.Equals(currLocalProdId))
                        {
                            index = item.Index;
                            break;
                        }
                    }
                    else // If both (local and remote) does not support comboFreqBandId or local only value combo is displayed; then compare the prodIds
                    {
                        // Otherwise the local SwitchSubBand id is matched against each row's band
                        // id.
                        if (((BLConsts.SComboInfo)item.Tag).Id.Equals(Link.LocalSiteReflector.SwitchSubBand))
                        {
                            index = item.Index;
                            break;
                        }
                    }  
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }

            return index;
        }

        /// <summary>
        /// Handles a ComboBandOperationFinished event for one site. Events from a site whose write
        /// was never started are ignored, so repeats and stray events do nothing. In link mode each
        /// site marks itself Finished and whichever site reports second runs the switchover.
        /// Success sets m_changeBandFinished, which releases the worker's loop; failure cancels the
        /// worker, which closes the dialog with a warning.
        /// </summary>
        private void OnChangeBandOperationFinished(GlobalConsts.eCommunityType p_community)
        {
            try
            {
                bool result = false;
                if (m_isLocalOnly)
                {
                    if ((p_community == GlobalConsts.eCommunityType.Local_Site) &&
                       (m_localComboSite.Started))
                    {
                        // Cleared before the switchover so a repeat event cannot run it twice.
                        m_localComboSite.Started = false;
                        result = PerformSwitchOverOperations();
                        if (result)
                        {
                            m_changeBandFinished = true;
                        }
                        else
                        {
                            FinishWork();
                        }
                    }
                }
                else
                {
                    if ((p_community == GlobalConsts.eCommunityType.Remote_Site) &&
                       (m_remoteComboSite.Started))
                    {
                        m_remoteComboSite.Started = false;
                        // The remote site is done; the switchover waits until the local site has
                        // also finished.
                        m_remoteComboSite.Finished = true;
                        if (m_localComboSite.Finished)
                        {
                            result = PerformSwitchOverOperations();
                            if (result)
                            {
                                m_changeBandFinished = true;
                            }
                            else
                            {
                                FinishWork();
                            }
                        }

                    }
                    else
                    {
                        if ((p_community == GlobalConsts.eCommunityType.Local_Site) &&
                      (m_localComboSite.Started))
                        {
                            m_localComboSite.Started = false;
                            m_localComboSite.Finished = true;
                            if (m_remoteComboSite.Finished)
                            {
                                result = PerformSwitchOverOperations();
                                if (result)
                                {
                                    m_changeBandFinished = true;
                                }
                                else
                                {
                                    FinishWork();
                                }
                            }
                        }
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
        }

        /// <summary>
        /// Does nothing unless the progress form exists and the worker is running. Cancelling makes
        /// DoWork set Cancel, so RunWorkerCompleted closes the dialog with the failure warning.
        /// </summary>
        private void FinishWork()
        {
            if (m_progressBar != null && m_worker.IsBusy)
            {
                m_progressBar.convergeProgress(1);
                m_worker.CancelAsync();
            }
        }

        /// <summary>
        /// Sets each site's operation mode to match the chosen band's switch operation, which is
        /// read from the local ComboSite only. The OK handler always gives the remote one the same
        /// value. Slave is written before master in link mode, and the result is true only if every
        /// setObjData call succeeded. Any other switch operation value writes nothing and returns
        /// true; an exception returns false.
        /// </summary>
        private bool PerformSwitchOverOperations()
        {
            bool result = true;
            GlobalConsts.eCommunityType otherCommunity;
            CProductID opposGenProdId;

            try
            {
                if (m_localComboSite.SwitchOperation == BLConsts.eComboSwitchOperations.SwitchAllowed)
                {
                    if (!m_isLocalOnly)
                    {
                        // Switching allowed: both ends simply go Active.
                        Link.SlaveSiteReflector.OperationMode = OPERATION_MODE_ACTIVE;
                        result = Link.SlaveSiteReflector.setObjData();

                        Link.MasterSiteReflector.OperationMode = OPERATION_MODE_ACTIVE;
                        result &= Link.MasterSiteReflector.setObjData();
                    }
                    else
                    {
                        Link.LocalSiteReflector.OperationMode = OPERATION_MODE_ACTIVE;
                        result = Link.LocalSiteReflector.setObjData();
                    }
                }
                else if (m_localComboSite.SwitchOperation == BLConsts.eComboSwitchOperations.SwitchNotAllowed)
                {
                    if (!m_isLocalOnly)
                    {
                        // Switching not allowed: desired rate index and trunks are zeroed before
                        // the mode is chosen, and they are written by the same setObjData call.
                        Link.SlaveSiteReflector.DesiredRateIndex = 0;
                        Link.SlaveSiteReflector.DesiredTrunks = 0;
                        if ((Link.SlaveSiteReflector.OperationMode == OPERATION_MODE_ACTIVE) ||
                           (Link.SlaveSiteReflector.OperationMode == OPERATION_MODE_ALIGNMENT))
                        {
                            // The slave's product id is the one of the community opposite the
                            // master's, so HSS support is checked on the slave's own unit.
                            otherCommunity = Link.LocalSiteReflector.getOppositeCommunityType(Link.LocalSiteReflector.MasterCommunityType);
                            opposGenProdId = null;
                            if (otherCommunity == GlobalConsts.eCommunityType.Local_Site)
                            {
                                opposGenProdId = Link.LocalProductId;
                            }
                            else
                            {
                                opposGenProdId = Link.RemoteProductId;
                            }
                            // With HSS supported and a known state other than Enable, an Error
                            // state suspends the site and any other state blocks it; otherwise an
                            // active or aligning site is blocked.
                            if (opposGenProdId.HSSSupported &&
                               Link.SlaveSiteReflector.HSSState != null &&
                               Link.SlaveSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Enable)
                            {
                                if (Link.SlaveSiteReflector.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.Error)
                                {
                                    Link.SlaveSiteReflector.OperationMode = OPERATION_MODE_SUSPENDED;
                                }
                                else
                                {
                                    Link.SlaveSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                                }
                            }
                            else
                            {
                                Link.SlaveSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                            }
                        }
                        else
                        {
                            // A slave that was neither active nor aligning is suspended, unlike
                            // the master, which is blocked in that case.
                            Link.SlaveSiteReflector.OperationMode = OPERATION_MODE_SUSPENDED;
                        }
                        result = Link.SlaveSiteReflector.setObjData();

                        Link.MasterSiteReflector.DesiredRateIndex = 0;
                        Link.MasterSiteReflector.DesiredTrunks = 0;
                        if ((Link.MasterSiteReflector.OperationMode == OPERATION_MODE_ACTIVE) ||
                           (Link.MasterSiteReflector.OperationMode == OPERATION_MODE_ALIGNMENT))
                        {
                            opposGenProdId = null;
                            // For the master the product id of the master community itself is
                            // used.
                            if (Link.LocalSiteReflector.MasterCommunityType == GlobalConsts.eCommunityType.Local_Site)
                            {
                                opposGenProdId = Link.LocalProductId;
                            }
                            else
                            {
                                opposGenProdId = Link.RemoteProductId;
                            }
                            if (opposGenProdId.HSSSupported &&
                               Link.MasterSiteReflector.HSSState != null &&
                               Link.MasterSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Enable)
                            {
                                if (Link.MasterSiteReflector.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.Error)
                                {
                                    Link.MasterSiteReflector.OperationMode = OPERATION_MODE_SUSPENDED;
                                }
                                else
                                {
                                    Link.MasterSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                                }
                            }
                            else
                            {
                                Link.MasterSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                            }
                        }
                        else
                        {
                            Link.MasterSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                        }
                        result &= Link.MasterSiteReflector.setObjData();
                    }
                    else
                    {
                        Link.LocalSiteReflector.DesiredRateIndex = 0;
                        Link.LocalSiteReflector.DesiredTrunks = 0;
                        // In local-only mode the mode changes only when the site is Active;
                        // otherwise the current mode is written back together with the zeroed rate
                        // and trunks.
                        if (Link.LocalSiteReflector.OperationMode == OPERATION_MODE_ACTIVE)
                        {
                            if (Link.LocalProductId.HSSSupported &&
                               Link.LocalSiteReflector.HSSState != null &&
                               Link.LocalSiteReflector.HSSState.CurrentOperatingState != GlobalConsts.eHSSOperatingStates.Enable)
                            {
                                if (Link.LocalSiteReflector.HSSState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.Error)
                                {
                                    Link.LocalSiteReflector.OperationMode = OPERATION_MODE_SUSPENDED;
                                }
                                else
                                {
                                    Link.LocalSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                                }
                            }
                            else
                            {
                                Link.LocalSiteReflector.OperationMode = OPERATION_MODE_BLOCKED;
                            }
                        }
                        result = Link.LocalSiteReflector.setObjData();
                    }
                }
                else if (m_localComboSite.SwitchOperation == BLConsts.eComboSwitchOperations.InactiveMode)
                {
                    if (!m_isLocalOnly)
                    {
                        // Inactive mode: rate and trunks are zeroed and each end is put in
                        // Standby.
                        Link.SlaveSiteReflector.DesiredRateIndex = 0;
                        Link.SlaveSiteReflector.DesiredTrunks = 0;

                        Link.SlaveSiteReflector.OperationMode = OPERATION_MODE_STANDBY;
                        result = Link.SlaveSiteReflector.setObjData();

                        Link.MasterSiteReflector.DesiredRateIndex = 0;
                        Link.MasterSiteReflector.DesiredTrunks = 0;

                        Link.MasterSiteReflector.OperationMode = OPERATION_MODE_STANDBY;
                        result &= Link.MasterSiteReflector.setObjData();
                    }
                    else
                    {
                        Link.LocalSiteReflector.DesiredRateIndex = 0;
                        Link.LocalSiteReflector.DesiredTrunks = 0;

                        Link.LocalSiteReflector.OperationMode = OPERATION_MODE_STANDBY;
                        result = Link.LocalSiteReflector.setObjData();
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
                return false;
            }
            return result;
        }

        /// <summary>
        /// Writes the chosen row's band to the units and marks the written sites as Started, so
        /// their later finish events are accepted. It returns false after showing an error message
        /// when a write fails; in that case the caller does not start the progress form or the
        /// worker.
        /// </summary>
        private bool SetBand(int l_selectedBand)
        {
            bool result = true;

            try
            {
                bool localResult = false;
                bool remoteResult = false;

                if (m_isLocalOnly)
                {
                    // In local-only mode the row's own Id is written, since local rows come
                    // straight from the local list.
                    Link.LocalSiteReflector.SwitchSubBand = ((BLConsts.SComboInfo)lstComboInfo.Items[l_selectedBand].Tag).Id;
                    localResult = Link.LocalSiteReflector.setObjData();

                    if (localResult)
                    {
                        m_localComboSite.Started = true;
                    }
                    else
                    {
                        MessageBox.Show(GlobalResource.frmComboMsg_E201_SET_BAND_FAILED, Text, MessageBoxButtons.OK);
                        result = false;
                    }
                }
                else
                {
                    string localBandId = null;
                    if (ComboFreqBandIdSupported)
                    {
                        bool idFound = false;
                        // The row may hold either site's entry after the merge, so the band is
                        // located again by FreqId in each site's own list to get that site's id.
                        string localProdFreqId = ((BLConsts.SComboInfo)lstComboInfo.Items[l_selectedBand].Tag).FreqId;
                        foreach (BLConsts.SComboInfo bandObj in Link.RemoteSiteReflector.ComboInfoList.Values)
                        {
                            if (localProdFreqId.Equals(bandObj.FreqId))
                            {
                                Link.RemoteSiteReflector.SwitchSubBand = bandObj.Id;
                                idFound = true;
                                break;
                            }
                        }
                        foreach (BLConsts.SComboInfo bandObj in Link.LocalSiteReflector.ComboInfoList.Values)
                        {
                            if (localProdFreqId.Equals(bandObj.FreqId))
                            {
                                localBandId = bandObj.Id;
                                // idFound keeps the remote search result, so only a missing remote
                                // match stops the change here, before anything is written.
                                idFound = idFound && true;
                                break;
                            }
                        }
                        if (!idFound)
                        {
                            MessageBox.Show(GlobalResource.frmComboMsg_E201_SET_BAND_FAILED, Text, MessageBoxButtons.OK);
                            return false;
                        }
                    }
                    else
                    {
                        // Without FreqId support both ends use the same band id.
                        Link.RemoteSiteReflector.SwitchSubBand = ((BLConsts.SComboInfo)lstComboInfo.Items[l_selectedBand].Tag).Id;
                        localBandId = ((BLConsts.SComboInfo)lstComboInfo.Items[l_selectedBand].Tag).Id;
                    }

                    // The remote end is written first; the local band is queued and written only
                    // if the remote write succeeds, because && does not evaluate its right side
                    // when the left is false. Queued earlier, it would stay in the local site's
                    // queue and go out with the next local write.
                    remoteResult = Link.RemoteSiteReflector.setObjData();
                    // The local band id is only queued after the remote write succeeded.
                    if (remoteResult && localBandId != null)
                    {
                        Link.LocalSiteReflector.SwitchSubBand = localBandId;
                    }
                    localResult = (remoteResult && Link.LocalSiteReflector.setObjData());

                    // Both sites are started together, so OnChangeBandOperationFinished waits for
                    // finish events from both.
                    if ((localResult) && (remoteResult))
                    {
                        m_localComboSite.Started = true;
                        m_remoteComboSite.Started = true;
                    }
                    else
                    {
                        MessageBox.Show(GlobalResource.frmComboMsg_E201_SET_BAND_FAILED, Text, MessageBoxButtons.OK);
                        result = false;
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }

            return result;
        }

        /// <summary>
        /// The single exit path: it detaches the business-layer handlers, closes the progress form,
        /// optionally warns that the change failed, then closes the dialog.
        /// </summary>
        private void CloseForm(bool p_withFailure)
        {
            RemoveHandlers();

            if (m_progressBar != null)
            {
                // Unhooked before closing so a late timeout cannot call CancelAsync on a finished
                // worker.
                m_progressBar.TimedOut -= new ProgressFrm.TimedOutEventHandler(m_progressBar_TimedOut);
                m_progressBar.Close();
                m_progressBar = null;
            }

            if (p_withFailure)
            {
                MessageBox.Show(GlobalResource.frmComboMsg_E202_CLOSE_WITH_FAILURE, Text,
                                MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            Close();
        }

        /// <summary>
        /// Toggles every top-level control, and with the panel that includes the band list; Cancel
        /// is re-enabled afterwards so the dialog can always be left.
        /// </summary>
        private void EnableForm(bool p_enabled)
        {
            foreach (Control control in Controls)
            {
                control.Enabled = p_enabled;
            }
            btnCancel.Enabled = true; // force it to enable
        }

        /// <summary>
        /// An empty SSID in the basic data disables OK and shows the warning icon with its tooltip.
        /// It runs after the read-only check, so OK stays disabled if either applies.
        /// </summary>
        private void SSIDValidation()
        {
            if (Link.BasicDataObj.Details.SSID.Equals(String.Empty))
            {
                btnOK.Enabled = false;
                lblSSIDwarning.Visible = true;
                lblSSIDwarning.NotificatinIcon = GlobalConsts.eNotifyIcon.NOTIF_ERROR_ICON;
                lblSSIDwarning.TooltipText = GlobalResource.frmComboMsg_SSID_LIMITATION;
                lblSSIDwarning.AddTooltipEvent();
            }
        }

        #endregion Methods

        #region Event Management

        /// <summary>
        /// Business-layer events can arrive on another thread, so the handler re-posts itself to
        /// the UI thread with BeginInvoke and returns; the second call does the work.
        /// </summary>
        private void BLStateMachine_TransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    this.BeginInvoke(new TransitionCompletedHandler(BLStateMachine_TransitionCompleted), new object[] { sender, e });
                    return;
                }

                switch((CBLStateMachine.EventID)e.EventID)
                {
                    case CBLStateMachine.EventID.RemoteCommDisconnected:
                        // A lost remote link only matters when the link is being configured; in
                        // local-only mode it is ignored.
                        if (!m_isLocalOnly)
                        {
                            // The worker is cancelled before the message box, and CloseForm passes
                            // false, so only the disconnect message is shown and not the failure
                            // warning.
                            FinishWork();
                            MessageBox.Show(GlobalResource.genMsgLinkDisconnectionDetected +
                                            "\r\n" +
                                            GlobalResource.DialogWillBeClosed,
                                            Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            CloseForm(false);
                        }
                        break;
                    case CBLStateMachine.EventID.DisconnectedFromUnit:
                        FinishWork();
                        MessageBox.Show(GlobalResource.genMsgLinkDisconnectionDetected + "\r\n" + GlobalResource.DialogWillBeClosed, Text,
                                        MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        CloseForm(false);
                        break;
                    case CBLStateMachine.EventID.ComboBandOperationFinished: // ComboConfig Operations
                        OnChangeBandOperationFinished(e.Community);
                        break;
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
        }


        #region Form Events Management

        /// <summary>
        /// Handlers go in before the interrupt is raised so the band data notifications are not
        /// missed. The form stays disabled with a wait cursor until InitComboInfoTable runs.
        /// </summary>
        private void frmComboConfig_Load(object sender, EventArgs e)
        {
            AddHandlers();

            EnableForm(false);

            Cursor.Current = Cursors.WaitCursor;
            if (m_isLocalOnly)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.ComboBandOperationsIntr, null, GlobalConsts.eCommunityType.Local_Site);
            }
            else
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.ComboBandOperationsIntr, null, GlobalConsts.eCommunityType.Both);
            }
        }


        /// <summary>
        /// Marks remote band data as arrived and builds the table only if local data has also
        /// arrived, then clears both flags so the next pair of updates triggers the next rebuild.
        /// Other query stages are ignored.
        /// </summary>
        private void RemoteSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    this.BeginInvoke(new SiteReflectorHandler(RemoteSiteReflector_DataUpdated),
                                                  new object[] { p_queryStage });
                    return;
                }            

                if (p_queryStage == GlobalConsts.eQueryStages.BLComboBands)
                {
                    m_remoteComboSite.Udated = true;
                    if (m_localComboSite.Udated)
                    {
                        m_localComboSite.Udated = false;
                        m_remoteComboSite.Udated = false;
                        InitComboInfoTable();
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
        }


        /// <summary>
        /// In local-only mode the table is built as soon as local band data arrives; in link mode
        /// it waits for the remote update as well.
        /// </summary>
        private void LocalSiteReflector_DataUpdated(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                if (this.InvokeRequired)
                {
                    this.BeginInvoke(new SiteReflectorHandler(LocalSiteReflector_DataUpdated),
                                                  new object[] { p_queryStage });
                    return;
                }
              
                if (p_queryStage == GlobalConsts.eQueryStages.BLComboBands)
                {
                    if (m_isLocalOnly)
                    {
                        InitComboInfoTable();
                    }
                    else
                    {
                        m_localComboSite.Udated = true;
                        if (m_remoteComboSite.Udated)
                        {
                            m_localComboSite.Udated = false;
                            m_remoteComboSite.Udated = false;
                            InitComboInfoTable();
                        }
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
        }


        /// <summary>
        /// Clears all per-site flags and asks for the band data again; the table is rebuilt by the
        /// DataUpdated handlers once it arrives.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            m_localComboSite.Clear();
            m_remoteComboSite.Clear();

            if (m_isLocalOnly)
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.ComboBandOperationsIntr, null, GlobalConsts.eCommunityType.Local_Site);
            }
            else
            {
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.ComboBandOperationsIntr, null, GlobalConsts.eCommunityType.Both);
            }
        }


        /// <summary>
        /// Runs a band change when the radio selection changed. The message depends on the selected
        /// row's switch operation and adds notes for external antennas and regulation. On Yes the
        /// band is written, the progress form is shown and the dialog is disabled, and the worker
        /// starts. Without a change it asks whether to close.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            try
            {
                string message = string.Empty;
                bool switchOK = false;
                int index = lstComboInfo.CurrentState;

                // Flags from an earlier attempt are cleared so only events after this write count.
                m_localComboSite.Clear();
                m_remoteComboSite.Clear();

                // Cleared before the worker starts so its loop cannot exit on a stale finish.
                m_changeBandFinished = false;
                if (lstComboInfo.IsDirty)
                {
                    if (m_isLocalOnly)
                    {
                        if (((BLConsts.SComboInfo)lstComboInfo.Items[index].Tag).SwitchOperation == BLConsts.eComboSwitchOperations.SwitchAllowed)
                        {
                            message = String.Format(GlobalResource.frmComboMsg_BASE_LOCAL, Link.LocalSiteReflector.Name) + Environment.NewLine + GlobalResource.frmComboMsg_INSTALLATION_ALLOWED;
                            m_localComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.SwitchAllowed;
                        }
                        else if (((BLConsts.SComboInfo)lstComboInfo.Items[index].Tag).SwitchOperation == BLConsts.eComboSwitchOperations.SwitchNotAllowed)
                        {
                            message = String.Format(GlobalResource.frmComboMsg_BASE_LOCAL, Link.LocalSiteReflector.Name) + Environment.NewLine + GlobalResource.frmComboMsg_INSTALLATION_NOT_ALLOWED;
                            m_localComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.SwitchNotAllowed;
                        }
                        else if (((BLConsts.SComboInfo)lstComboInfo.Items[index].Tag).SwitchOperation == BLConsts.eComboSwitchOperations.InactiveMode)
                        {
                            message = String.Format(GlobalResource.frmComboMsg_BASE_LOCAL, Link.LocalSiteReflector.Name) + Environment.NewLine + GlobalResource.frmComboMsg_InactiveMode;
                            m_localComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.InactiveMode;
                        }

                        if (Link.LocalSiteReflector.AntennaParamsObj.AntennaExternal)
                        {
                            message = message + Environment.NewLine + Environment.NewLine + GlobalResource.frmComboMsg_EXTERNAL_ANTENNA;
                        }
                    }
                    else
                    {
                        if (((BLConsts.SComboInfo)lstComboInfo.Items[index].Tag).SwitchOperation == BLConsts.eComboSwitchOperations.SwitchAllowed)
                        {
                            message = String.Format(GlobalResource.frmComboMsg_BASE_LOCAL_REMOTE,
                                                    Link.LocalSiteReflector.Name, Link.RemoteSiteReflector.Name) + Environment.NewLine + GlobalResource.frmComboMsg_INSTALLATION_ALLOWED;
                            m_localComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.SwitchAllowed;
                            m_remoteComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.SwitchAllowed;
                        }
                        else if (((BLConsts.SComboInfo)lstComboInfo.Items[index].Tag).SwitchOperation == BLConsts.eComboSwitchOperations.SwitchNotAllowed)
                        {
                            message = String.Format(GlobalResource.frmComboMsg_BASE_LOCAL_REMOTE,
                                                    Link.LocalSiteReflector.Name, Link.RemoteSiteReflector.Name) + Environment.NewLine + GlobalResource.frmComboMsg_INSTALLATION_NOT_ALLOWED;
                            m_localComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.SwitchNotAllowed;
                            m_remoteComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.SwitchNotAllowed;
                        }
                        else if (((BLConsts.SComboInfo)lstComboInfo.Items[index].Tag).SwitchOperation == BLConsts.eComboSwitchOperations.InactiveMode)
                        {
                            message = String.Format(GlobalResource.frmComboMsg_BASE_LOCAL_REMOTE,
                                                    Link.LocalSiteReflector.Name, Link.RemoteSiteReflector.Name) + Environment.NewLine + GlobalResource.frmComboMsg_InactiveMode;
                            m_localComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.InactiveMode;
                            m_remoteComboSite.SwitchOperation = BLConsts.eComboSwitchOperations.InactiveMode;
                        }

                        if (Link.LocalSiteReflector.AntennaParamsObj.AntennaExternal ||
                           Link.RemoteSiteReflector.AntennaParamsObj.AntennaExternal)
                        {
                            message = message + Environment.NewLine + Environment.NewLine + GlobalResource.frmComboMsg_EXTERNAL_ANTENNA;
                        }
                    }
                    // A switch operation other than the three handled leaves the message empty, so
                    // no question is asked and nothing is written.
                    if (!message.Equals(string.Empty))
                    {
                        message = message + Environment.NewLine + Environment.NewLine + GlobalResource.comboRegulationNote;
                        message = message + Environment.NewLine + Environment.NewLine + GlobalConsts.LanmeraODUAskContinue;
                        if (MessageBox.Show(message, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Warning) == DialogResult.Yes)
                        {
                            switchOK = true;
                        }
                    }

                    if (switchOK)
                    {
                        // A failed write already showed its error, so the dialog stays open for
                        // another try.
                        if (!SetBand(index))
                        {
                            return;
                        }

                        m_progressBar = new ProgressFrm(GlobalResource.frmComboConfigMsg_ChangingBand, PROCESS_TIMEOUT);

                        m_progressBar.TimedOut += new ProgressFrm.TimedOutEventHandler(m_progressBar_TimedOut);
                        m_progressBar.TopMost = true;
                        m_progressBar.Show(this);
                        m_progressBar.StartPosition = FormStartPosition.CenterParent;
                        // The dialog stays disabled while the worker runs; the closing path ends
                        // it.
                        Enabled = false;

                        // The worker only waits; the switchover itself is driven by the
                        // state-machine events on the UI thread.
                        m_worker.RunWorkerAsync();
                    }
                    else
                    {
                        return;
                    }
                }
                else
                {
                    if (MessageBox.Show(GlobalResource.frmComboMsg_NO_CHANGES, Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information) == DialogResult.Yes)
                    {
                        Close();
                    }
                    else
                    {
                        return;
                    }
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }
        }

        /// <summary>
        /// A timeout cancels the worker, and RunWorkerCompleted then closes the dialog with the
        /// failure warning.
        /// </summary>
        private void m_progressBar_TimedOut()
        {
            m_worker.CancelAsync();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            CloseForm(false);
        }

        #endregion Form Events Management

        #region BackgroundWorker Events Management

        /// <summary>
        /// Raised on the UI thread once the band change has finished and the pre-reset wait is
        /// over. Handlers are removed first so events raised while the units reset, such as a
        /// disconnect, no longer reach this form. The remote end is reset before the local one, and
        /// the local reset is tried only if the remote one succeeded.
        /// </summary>
        private void m_worker_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            bool resetResult = false;
            string message = String.Empty;

            RemoveHandlers();


            if (m_isLocalOnly)
            {
                resetResult = Link.LocalSiteReflector.ResetOdu();
                if (resetResult)
                {
                    m_progressBar.Message = GlobalConsts.Lanmera_RESET_SITE;
                    if (ResetExecuted != null)
                    {
                        ResetExecuted(GlobalConsts.eCommunityType.Local_Site);
                    }
                }
            }
            else
            {
                resetResult = Link.RemoteSiteReflector.ResetOdu();
                if (resetResult)
                {
                    // The single-site message is kept if the local reset fails, and replaced by
                    // the two-site message when it succeeds.
                    message = GlobalConsts.Lanmera_RESET_SITE;
                    if (ResetExecuted != null)
                    {
                        ResetExecuted(GlobalConsts.eCommunityType.Remote_Site);
                    }
                    resetResult = Link.LocalSiteReflector.ResetOdu();

                    if (resetResult)
                    {
                        message = GlobalConsts.Lanmera_RESET_SITES;
                        if (ResetExecuted != null)
                        {
                            ResetExecuted(GlobalConsts.eCommunityType.Local_Site);
                        }
                    }

                    m_progressBar.Message = message;
                }
            }

            m_progressBar.convergeProgress(2);
        }

        /// <summary>
        /// A cancelled worker means timeout, failure or disconnect and closes with the warning;
        /// otherwise the result chooses the warning, and both paths in DoWork that reach here set
        /// it to false.
        /// </summary>
        private void m_worker_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if (e.Cancelled)
            {
                CloseForm(true);
                return;
            }
            CloseForm((bool)e.Result);
        }

        /// <summary>
        /// Polls without pausing until the switchover has finished or cancellation is requested.
        /// After a finish it waits, reports progress so the UI thread resets the units, and waits
        /// again before completing.
        /// </summary>
        private void m_worker_DoWork(object sender, DoWorkEventArgs e)
        {
            try
            {
                BackgroundWorker worker = sender as BackgroundWorker;

                do
                {
                    /*Do Nothing*/
                } while ((!worker.CancellationPending) && (!m_changeBandFinished));


                // Clearing the flag after reading it prevents a later run from exiting its loop at
                // once.
                if (m_changeBandFinished)
                {
                    e.Result = false;
                    m_changeBandFinished = false;
                }
                else
                {
                    // Reached only when the loop ended through cancellation, so the wait and reset
                    // below are skipped.
                    e.Cancel = true;
                }

                if (!worker.CancellationPending)
                {
                    Thread.Sleep(BEFORE_RESET_TIMEOUT);
                    // The percentage is not read by the handler; the report only serves to run the
                    // reset on the UI thread.
                    worker.ReportProgress(80);
                    Thread.Sleep(AFTER_RESET_TIMEOUT);

                    e.Result = false;
                }
            }
            catch (Exception eX)
            {
                ErrorLogger.addToLog(eX.StackTrace, eX.Message);
            }

        }

        #endregion BackgroundWorker Events Management

        /// <summary>
        /// KeyPreview is on, so the form sees keys before its controls; both handlers pass them on
        /// to the shared debug key handlers.
        /// </summary>
        private void frmComboConfig_KeyDown(object sender, KeyEventArgs e)
        {
            UIMethods.Debug_KeyDownHandler(this, e);
        }

        private void frmComboConfig_KeyUp(object sender, KeyEventArgs e)
        {
            UIMethods.Debug_KeyUpHandler(sender, e);
        }

        #endregion Event Management




    }
}
