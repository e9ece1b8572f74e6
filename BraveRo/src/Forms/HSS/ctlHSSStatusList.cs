/*
 * Shows HSS status for a link's local and/or remote device in a details-view ListView. The first
 * column holds row labels, and each displayed site gets one further column. The rows are operating
 * state, synchronization status, pulse detection and, when PTP is supported, Ethernet
 * synchronization. InitHSSStatusList must run first: it checks that the required device reflectors
 * and HSS states exist, chooses the subitem index of each site, sizes the columns, builds the rows
 * through one of the Create*View methods, and then subscribes to the reflectors' DataUpdated
 * events and, for some link types, to a state machine's TransitionCompleted event. Data updates
 * are queued to the UI thread and end in UpdateHssStatusList, which rewrites cell texts, the
 * pulse-row text colour and the master/slave background colours; Dispose unsubscribes the same
 * handlers, and most methods log exceptions to ErrorLogger rather than let them propagate.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using System.Windows.Threading;
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo.Forms.HSS
{
    /// <summary>
    /// Rows are addressed by position throughout: 0 is the operating state, 1 synchronization
    /// status, 2 pulse detection, and 3 Ethernet synchronization when that row was created. Every
    /// reader and writer below uses these numbers, so adding or reordering rows means changing all
    /// of them together.
    /// </summary>
    public class ctlHSSStatusList : System.Windows.Forms.UserControl
    {
        #region Private variables

        /// <summary>
        /// Which site columns are shown. It is set only by InitHSSStatusList and read by the
        /// handlers, which ignore events for a site that has no column, and by the colour and
        /// sizing methods.
        /// </summary>
        private GlobalConsts.eSites m_displayedSites;
        /// <summary>
        /// Which sites actually provide HSS data. The Create*View methods use it to decide, per
        /// column, whether cells are filled from live state or from the Independent / Not supported
        /// placeholders.
        /// </summary>
        private GlobalConsts.eSites m_supportedSites;

        /// <summary>
        /// Row labels are read from the resources once, when the instance is constructed, whereas
        /// the public label properties below read the resources on every access.
        /// </summary>
        private readonly string _operation = GlobalResource.ctlHSSStatusListMsg_Operation;
        private readonly string _status = GlobalResource.ctlHSSStatusListMsg_Status;
        private readonly string _synchronization = GlobalResource.ctlHSSStatusListMsg_Synchronization;
        private readonly string _externalPulses = GlobalResource.frmInventoryMsg_HssExternalPulses;
        private readonly string _serialStatus = GlobalResource.ctlHSSStatusListMsg_SerialSynchronization;
        private readonly string _serialPulses = GlobalResource.frmInventoryMsg_HssSerialPulses;
        private readonly string _ethernetStatus = GlobalResource.ctlHSSStatusListMsg_EthernetSynchronization;
        private readonly string _ethernetPulses = GlobalResource.frmInventoryMsg_HssEthernetPulses;

        /// <summary>
        /// Subitem 0 is always the row label. In the two-site view the local column is subitem 1
        /// and the remote column is subitem 2; when only the remote site is displayed,
        /// InitHSSStatusList moves the remote index to 1 because it is then the only data column.
        /// </summary>
        private int m_localSubItemIndex = 1;
        private int m_remoteSubItemIndex = 2;

        /// <summary>
        /// To detect redundant calls
        /// </summary>
        protected bool m_disposed = false;

        #endregion

        #region Properties

        /// <summary>
        /// Public label texts for use outside this control; unlike the private readonly label
        /// fields they are resolved each time they are read.
        /// </summary>
        public string HssOpMode
        {
            get { return GlobalResource.ctlHSSStatusListMsg_Operation; }
        }

        public string HssStatus
        {
            get { return GlobalResource.ctlHSSStatusListMsg_Status; }
        }

        /// <summary>
        /// Returns the serial-specific label when either product supports HSS over Ethernet, and
        /// the generic synchronization label otherwise.
        /// </summary>
        public string SerialSyncStatus
        {
            get
            {
                return HssOverTheEthSupported
                           ? GlobalResource.ctlHSSStatusListMsg_SerialSynchronization
                           : GlobalResource.ctlHSSStatusListMsg_Synchronization;
            }
        }

        /// <summary>
        /// Same choice for the pulse label: serial pulses when either side supports HSS over
        /// Ethernet, external pulses otherwise.
        /// </summary>
        public string SerialPulseStatus
        {
            get
            {
                return HssOverTheEthSupported
                           ? GlobalResource.frmInventoryMsg_HssSerialPulses
                           : GlobalResource.frmInventoryMsg_HssExternalPulses;
            }
        }

        public string EthernetSyncStatus
        {
            get { return GlobalResource.ctlHSSStatusListMsg_EthernetSynchronization; }
        }

        public string EthernetPulseStatus
        {
            get { return GlobalResource.frmInventoryMsg_HssEthernetPulses; }
        }

        /// <summary>
        /// True when at least one side has a product id that reports HSS over Ethernet support; a
        /// null product id on a side counts as not supported for that side.
        /// </summary>
        private bool HssOverTheEthSupported
        {
            get
            {
                return Link.LocalProductId != null && Link.LocalProductId.HssOverTheEthernetSupported ||
                       Link.RemoteProductId != null && Link.RemoteProductId.HssOverTheEthernetSupported;
            }
        }

        /// <summary>
        /// Placeholder shown in the operating-state row for a site that is independent or has no
        /// HSS data; HssNotSupported fills that site's other rows.
        /// </summary>
        private string HssIndependent
        {
            get { return GlobalResource.hssTxtInu; }
        }

        private string HssNotSupported
        {
            get { return GlobalResource.genTxtNotSupported; }
        }

        /// <summary>
        /// Each local display value is fetched through LocalHssState from the reflector at the
        /// moment of reading; this control keeps no copy, so a read always reflects the state held
        /// by the reflector at that time.
        /// </summary>
        private string LocalHssOpMode
        {
            get { return LocalHssState.CurrentOperatingStateDisplayValue; }
        }

        private string LocalSerialSyncStat
        {
            get { return LocalHssState.SynchronizationStatusDisplayValue; }
        }

        private string LocalSerialPulseStat
        {
            get { return LocalHssState.ExternalPulsesDetectionStatusDisplayValue; }
        }

        private string LocalEthernetSyncStat
        {
            get { return LocalHssState.EthernetSyncStatusDisplayValue; }
        }

        private string LocalEthernetPulseStat
        {
            get { return LocalHssState.EthernetPulsesDetectionStatusDisplayValue; }
        }

        /// <summary>
        /// Remote counterparts of the local display values, read the same way through
        /// RemoteHssState.
        /// </summary>
        private string RemoteHssOpMode
        {
            get { return RemoteHssState.CurrentOperatingStateDisplayValue; }
        }

        private string RemoteSerialSyncStat
        {
            get { return RemoteHssState.SynchronizationStatusDisplayValue; }
        }

        private string RemoteSerialPulseStat
        {
            get { return RemoteHssState.ExternalPulsesDetectionStatusDisplayValue; }
        }

        private string RemoteEthernetSyncStat
        {
            get { return RemoteHssState.EthernetSyncStatusDisplayValue; }
        }

        private string RemoteEthernetPulseStat
        {
            get { return RemoteHssState.EthernetPulsesDetectionStatusDisplayValue; }
        }

        /// <summary>
        /// Label choice for the synchronization row: a site with PTP support gets the generic
        /// synchronization label, and otherwise the serial label is used. The Any variant needs
        /// both sites to support PTP, so local PTP with a serial-only remote gives the serial
        /// label.
        /// </summary>
        private string SynchStatTextLocal
        {
            get
            {
                return (HssPtpSupportedLocal) ? _synchronization : _serialStatus;
            }
        }

        private string SynchStatTextRemote
        {
            get
            {
                return (HssPtpSupportedRemote) ? _synchronization : _serialStatus;
            }
        }

        private string SynchStatTextAny
        {
            get
            {
                return (HssPtpSupportedLocal && HssPtpSupportedRemote) ? _synchronization : _serialStatus;
            }
        }

        /// <summary>
        /// Same rule for the pulse row: PTP support selects the external-pulses label, and its
        /// absence selects the serial-pulses label; the Any variant again requires both sites.
        /// </summary>
        private string SynchPulsesTextLocal
        {
            get
            {
                return (HssPtpSupportedLocal) ? _externalPulses : _serialPulses;
            }
        }

        private string SynchPulsesTextRemote
        {
            get
            {
                return (HssPtpSupportedRemote) ? _externalPulses : _serialPulses;
            }
        }

        private string SynchPulsesTextAny
        {
            get
            {
                return (HssPtpSupportedLocal && HssPtpSupportedRemote) ? _externalPulses : _serialPulses;
            }
        }

        /// <summary>
        /// Requires Link.RemoteDeviceReflector to be set. The returned state itself may be null,
        /// and DataUpdatedRemote, IsDataValid and the colour methods test for that.
        /// </summary>
        private CHSSState RemoteHssState
        {
            get { return Link.RemoteDeviceReflector.HSSState; }
        }

        /// <summary>
        /// Requires Link.LocalDeviceReflector to be set; a null result is tested by
        /// DataUpdatedLocal, IsDataValid and the colour methods.
        /// </summary>
        private CHSSState LocalHssState
        {
            get { return Link.LocalDeviceReflector.HSSState; }
        }

        /// <summary>
        /// PTP counts as supported only when the product supports HSS over Ethernet and the device
        /// reports PTPv1 or PTPv2 as its sync protocol. This decides whether the fourth, Ethernet
        /// row exists. It reads Link.RemoteProductId and RemoteHssState directly, so both must be
        /// available whenever it is evaluated.
        /// </summary>
        protected bool HssPtpSupportedRemote
        {
            get
            {
                return Link.RemoteProductId.HssOverTheEthernetSupported &&
                        (RemoteHssState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.PTPv1 ||
                        RemoteHssState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.PTPv2);
            }
        }

        /// <summary>
        /// Local counterpart of HssPtpSupportedRemote, with the same two conditions and the same
        /// need for the product id and HSS state to be available.
        /// </summary>
        protected bool HssPtpSupportedLocal
        {
            get
            {
                return Link.LocalProductId.HssOverTheEthernetSupported &&
                        (LocalHssState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.PTPv1 ||
                        LocalHssState.SupportedSyncProto == GlobalConsts.HssSyncProtocols.PTPv2);
            }
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Only creates the child controls. The list stays empty and no events are subscribed until
        /// InitHSSStatusList is called.
        /// </summary>
        public ctlHSSStatusList()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Registering with the container lets the container dispose this control together with its
        /// other components.
        /// </summary>
        public ctlHSSStatusList(IContainer container)
        {
            // To support the Visual Studio designer...
            container.Add(this);
            this.InitializeComponent();
        }

        #endregion

        #region Event handlers

        /// <summary>
        /// Sets the tooltip for the cell under the pointer. The row is found by probing x = 10,
        /// which lies in the label column, and the column by summing widths from the left. Example
        /// with widths 108, 163, 163 and X = 200: after column 0 the running sum is 108, which is
        /// too small, and after column 1 it is 271, so subitem 1 supplies the text. Pointing inside
        /// the label column clears the tooltip.
        /// </summary>
        private void HSSStatusList_MouseMove(object sender, MouseEventArgs e)
        {
            int lastColumnWidth = 0;
            try
            {
                // Over empty space below the last row GetItemAt returns null, so the Index access
                // throws; the catch then clears the tooltip and logs the exception.
                int rowIndex = HSSStatusList.GetItemAt(10, e.Y).Index;

                for (int i = 0; i <= HSSStatusList.Columns.Count - 1; i++)
                {
                    lastColumnWidth += HSSStatusList.Columns[i].Width;
                    if (e.X <= lastColumnWidth && e.X > HSSStatusList.Columns[0].Width)
                    {
                        // GetTooltip expands known pulse-status texts into longer messages; any
                        // other cell text becomes its own tooltip.
                        HSSToolTip.SetToolTip(HSSStatusList, GetTooltip(HSSStatusList.Items[rowIndex].SubItems[i].Text));
                        break;
                    }
                    else if (e.X < HSSStatusList.Columns[0].Width)
                    {
                        HSSToolTip.SetToolTip(HSSStatusList, "");
                    }
                }
            }
            catch (System.Exception exc)
            {
                HSSToolTip.SetToolTip(HSSStatusList, "");
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Subscribed for HUBEVAL and IUEVAL links. In the two-site view, a transition to
        /// independent or master replaces every row's remote cell with "--". Other events and
        /// single-site views leave the list unchanged. A later remote status update can overwrite
        /// the dashes.
        /// </summary>
        private void TransitionCompleted(object sender, TransitionCompletedEventArgs e)
        {
            try
            {
                if (m_displayedSites != GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE)
                    return;

                // The event id arrives in the shared event args and is cast to this state
                // machine's enumeration; TransitionCompletedGss casts the same field to the GSS
                // enumeration instead.
                var EventId = (CBLStateMachine.EventID)e.EventID;
                switch (EventId)
                {
                    case CBLStateMachine.EventID.OperatingStateIndependent:
                    case CBLStateMachine.EventID.OperatingStateMaster:
                        // OfType turns the non-generic Items collection into typed items so that
                        // the remote cell of each row can be set; the index is the remote column's
                        // subitem, 2 in this view.
                        HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                            a.SubItems[m_remoteSubItemIndex].Text = "--"
                        );
                        break;
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// GSS counterpart of TransitionCompleted, subscribed for GSS links. Only the independent
        /// transition is handled; it blanks the remote column in the two-site view.
        /// </summary>
        private void TransitionCompletedGss(object sender, TransitionCompletedEventArgs e)
        {
            try
            {
                if (m_displayedSites != GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE)
                    return;

                var EventId = (CGSSStateMachine.EventID)e.EventID;
                switch (EventId)
                {
                    case CGSSStateMachine.EventID.OperatingStateIndependent:
                        HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                            a.SubItems[m_remoteSubItemIndex].Text = "--"
                        );
                        break;
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// When HSSState on the local device(site) changed.
        /// </summary>
        private void DataUpdatedLocal(GlobalConsts.eQueryStages queryStage)
        {
            try
            {
                // Handler for the local reflector's DataUpdated event. Nothing is queued when the
                // local state is missing, when only the remote site is shown, or when the stage is
                // not StatusUpdate.
                if (LocalHssState == null) return;

                if (m_displayedSites == GlobalConsts.eSites.REMOTE_SITE) return;

                if (queryStage == GlobalConsts.eQueryStages.StatusUpdate)
                {
                    // The update is queued with BeginOnUiThread because it writes to ListView
                    // items. The queued lambda reads the HSS state when it runs, not when the
                    // event was raised.
                    Dispatch.BeginOnUiThread(() =>
                    {
                        // In the two-site view this rewrites only the local column, and only when
                        // IsStatusesUpdated finds a change; the background refresh at its end
                        // still covers both columns.
                        UpdateHssStatusList(GlobalConsts.eSites.LOCAL_SITE);
                    });
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// When HSSState on the remote device(site) changed.
        /// </summary>
        private void DataUpdatedRemote(GlobalConsts.eQueryStages p_queryStage)
        {
            try
            {
                // Handler for the remote reflector's DataUpdated event. It applies the same three
                // filters as DataUpdatedLocal: a missing remote state, a non-StatusUpdate stage,
                // or a local-only view all return before anything is queued.
                if (RemoteHssState == null) return;

                if (p_queryStage != GlobalConsts.eQueryStages.StatusUpdate) return;

                if (m_displayedSites == GlobalConsts.eSites.LOCAL_SITE) return;

                Dispatch.BeginOnUiThread(() =>
                {
                    // REMOTE_SITE is passed even in the two-site view. Only the remote column is
                    // rewritten, through m_remoteSubItemIndex, and only when its cells differ from
                    // the current state.
                    UpdateHssStatusList(GlobalConsts.eSites.REMOTE_SITE);
                });
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Subscribes the data and transition handlers, skipping each subscription whose source
        /// object is absent. The BL state machine comes from LinkManager for HUBEVAL and IUEVAL
        /// links and from DeviceManager for GSS links; other link types get only the DataUpdated
        /// handlers.
        /// </summary>
        private void AddHandlers()
        {
            try
            {
                if (Link.LocalDeviceReflector != null)
                {
                    Link.LocalDeviceReflector.DataUpdated +=
                        DataUpdatedLocal;
                }

                if (Link.RemoteDeviceReflector != null)
                {
                    Link.RemoteDeviceReflector.DataUpdated +=
                        DataUpdatedRemote;
                }

                if (Link.LinkType == GlobalConsts.eProjectType.HUBEVAL || Link.LinkType == GlobalConsts.eProjectType.IUEVAL)
                {
                    if (Link.LinkManager != null)
                    {
                        Link.LinkManager.BLStateMachine.TransitionCompleted +=
                            TransitionCompleted;
                    }
                }

                if (Link.LinkType == GlobalConsts.eProjectType.GSS && Link.DeviceManager != null)
                {
                    Link.DeviceManager.BLStateMachine.TransitionCompleted +=
                        TransitionCompletedGss;
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Mirrors AddHandlers with identical conditions. The same sources are released only if the
        /// link's reflectors, link type and managers are unchanged since the subscription.
        /// </summary>
        private void RemoveHandlers()
        {
            try
            {
                if (Link.LocalDeviceReflector != null)
                {
                    Link.LocalDeviceReflector.DataUpdated -=
                        DataUpdatedLocal;
                }

                if (Link.RemoteDeviceReflector != null)
                {
                    Link.RemoteDeviceReflector.DataUpdated -=
                        DataUpdatedRemote;
                }

                if (Link.LinkType == GlobalConsts.eProjectType.HUBEVAL || Link.LinkType == GlobalConsts.eProjectType.IUEVAL)
                {
                    if (Link.LinkManager != null)
                    {
                        Link.LinkManager.BLStateMachine.TransitionCompleted -=
                            TransitionCompleted;
                    }
                }

                if (Link.LinkType == GlobalConsts.eProjectType.GSS && Link.DeviceManager != null)
                {
                    Link.DeviceManager.BLStateMachine.TransitionCompleted -=
                        TransitionCompletedGss;
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #endregion

        #region ListView methods

        /// <summary>
        /// Appends one row with itemTitle in subitem 0 and each further argument in the next
        /// subitem. The number of arguments therefore decides how many data columns the row fills,
        /// and it must match the columns the caller created.
        /// </summary>
        private void ListViewMakeRow(string itemTitle, params string[] subitemTitles)
        {
            try
            {
                ListViewItem li;
                li = this.HSSStatusList.Items.Add(itemTitle);
                // Without this, ListView draws every subitem with the item's own colours and font,
                // and the per-cell ForeColor, BackColor and Font set later would have no visible
                // effect.
                li.UseItemStyleForSubItems = false;
                for (int i = subitemTitles.GetLowerBound(0); i <= subitemTitles.GetUpperBound(0); i++)
                {
                    li.SubItems.Add(subitemTitles[i]);
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Takes flat triples of header text, width and alignment; for example (label, 108, Center,
        /// name, 163, Center) makes two columns. Columns are cleared and recreated on every call,
        /// while rows are cleared separately by InitHSSStatusList.
        /// </summary>
        private void ListViewMakeColumnHeaders(params object[] headerInfo)
        {
            try
            {
                HSSStatusList.Columns.Clear();
                // Steps through the arguments three at a time. The argument count must be a
                // multiple of three, or the access at i + 1 or i + 2 throws into the catch.
                for (int i = headerInfo.GetLowerBound(0); i <= headerInfo.GetUpperBound(0); i = i + 3)
                {
                    this.HSSStatusList.Columns.Add((string)headerInfo[i], (int)headerInfo[i + 1], (HorizontalAlignment)headerInfo[i + 2]);
                }

                // ii starts at 3, the text of the second triple, and advances by one triple per
                // column. This pairs each header text with columns 1, 2 and so on in order, so
                // column 0's label is never shortened.
                int ii = 3;
                foreach (var col in HSSStatusList.Columns)
                {
                    // here iterator must be greater than 0, cause on the first iteration
                    // the ListView shows an error. it is a .NET error 
                    if (((ColumnHeader)col).Index > 0)
                    {
                        SetHeaderText((string)headerInfo[ii], ((ColumnHeader)col).Index);
                        ii = ii + 3;
                    }
                }

            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #endregion

        #region Update subitem colors

        /// <summary>
        /// Only acts in the two-site view. Each site's column gets a FloralWhite background when
        /// that site's operating state is MSG, SLAVE or SLAVE_FB, and the window colour otherwise,
        /// including when that site's state is missing. Single-site views keep their default
        /// backgrounds.
        /// </summary>
        private void SetHubSiteMasterColor()
        {
            try
            {
                Color masterColor = SystemColors.Window;

                switch (m_displayedSites)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                        if (LocalHssState != null)
                        {
                            if (LocalHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.MSG ||
                                LocalHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.SLAVE ||
                                LocalHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.SLAVE_FB)
                                masterColor = Color.FloralWhite;
                        }
                        else
                        {
                            masterColor = SystemColors.Window;
                        }

                        foreach (ListViewItem item in this.HSSStatusList.Items)
                        {
                            // A colour is written only when it differs from the current one, so
                            // repeating an update with an unchanged state assigns nothing.
                            if (!item.SubItems[m_localSubItemIndex].BackColor.Equals(masterColor))
                                item.SubItems[m_localSubItemIndex].BackColor = masterColor;
                        }

                        // Reset before the remote side is evaluated so that the local result does
                        // not carry over to the remote column.
                        masterColor = SystemColors.Window;
                        if (RemoteHssState != null)
                        {
                            if (RemoteHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.MSG ||
                                RemoteHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.SLAVE ||
                                RemoteHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.SLAVE_FB)
                                masterColor = Color.FloralWhite;
                        }
                        else
                        {
                            masterColor = SystemColors.Window;
                        }

                        foreach (ListViewItem item in this.HSSStatusList.Items)
                        {
                            if (!item.SubItems[m_remoteSubItemIndex].BackColor.Equals(masterColor))
                                item.SubItems[m_remoteSubItemIndex].BackColor = masterColor;
                        }

                        break;
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Sets the text colour of row 2, the pulse row, in the given site's column. DETECTED is
        /// green only when that same site is MASTER, and dark goldenrod otherwise. The
        /// generating-and-detected states are green, multiple sources is red, the generating and
        /// improper states are dark goldenrod, and any other status stays black.
        /// </summary>
        private void SetExternalPulsesColor(GlobalConsts.eSites displayedSite, GlobalConsts.eHSSExtPulsesDetectionStatus externalPulses)
        {
            try
            {
                Color itemColor = Color.Black;
                switch (externalPulses)
                {
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.DETECTED:
                        switch (displayedSite)
                        {
                            case GlobalConsts.eSites.LOCAL_SITE:
                                if (LocalHssState != null && LocalHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.MASTER)
                                {
                                    itemColor = Color.Green;
                                }
                                else
                                {
                                    itemColor = Color.DarkGoldenrod;
                                }
                                break;
                            case GlobalConsts.eSites.REMOTE_SITE:
                                if (RemoteHssState != null && RemoteHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.MASTER)
                                {
                                    itemColor = Color.Green;
                                }
                                else
                                {
                                    itemColor = Color.DarkGoldenrod;
                                }
                                break;
                        }
                        break;
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.DETECTED_STATE_GEN:
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.GENERATING_2_DETECTED:
                        itemColor = Color.Green;
                        break;
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.MULTIPLE_SOURCES_DETECTED:
                        itemColor = Color.Red;
                        break;
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.GENERATING:
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.GENERATING_2_IMPROPER_DETECTED:
                    case GlobalConsts.eHSSExtPulsesDetectionStatus.IMPROPER_DETECTED:
                        itemColor = Color.DarkGoldenrod;
                        break;
                }
                // Row 2 must already exist; every Create*View path adds three rows before calling
                // this. A displayedSite of both or neither matches no case here and changes no
                // colour.
                switch (displayedSite)
                {
                    case GlobalConsts.eSites.LOCAL_SITE:
                        this.HSSStatusList.Items[2].SubItems[m_localSubItemIndex].ForeColor = itemColor;
                        break;
                    case GlobalConsts.eSites.REMOTE_SITE:
                        this.HSSStatusList.Items[2].SubItems[m_remoteSubItemIndex].ForeColor = itemColor;
                        break;
                }
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #endregion

        #region UpdateHssStatusList

        /// <summary>
        /// Rewrites the cells of the given site or sites from the current HSS state. An INDEPENDENT
        /// site shows the independent text plus Not supported in its other rows. Otherwise the live
        /// display values are written and the pulse colour is refreshed. Single-site updates write
        /// only when IsStatusesUpdated reports a change, while the two-site case writes
        /// unconditionally. The background refresh runs at the end unless an exception stops the
        /// method earlier.
        /// </summary>
        private void UpdateHssStatusList(GlobalConsts.eSites displayedSite)
        {
            try
            {
                switch (displayedSite)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                        // Requires both LocalHssState and RemoteHssState. A null state throws
                        // here, and the catch then skips the remaining writes and the background
                        // refresh.
                        if (LocalHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.INDEPENDENT)
                        {
                            SetLocalText(0, HssIndependent);
                            SetLocalText(1, HssNotSupported);
                            SetLocalText(2, HssNotSupported);
                            // Row 3 is the Ethernet row. It is written only under a PTP condition
                            // because it exists only when the view was built with PTP support.
                            if (HssPtpSupportedLocal || HssPtpSupportedRemote)
                            {
                                SetLocalText(3, HssNotSupported);
                            }
                        }
                        else
                        {
                            SetLocalText(0, LocalHssOpMode);
                            SetLocalText(1, LocalSerialSyncStat);
                            SetLocalText(2, LocalSerialPulseStat);
                            if (HssPtpSupportedLocal || HssPtpSupportedRemote)
                            {
                                SetLocalText(3, LocalEthernetSyncStat);
                            }
                            SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_SITE, LocalHssState.ExternalPulsesDetectionStatus);
                        }

                        if (RemoteHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.INDEPENDENT)
                        {
                            SetRemoteText(0, HssIndependent);
                            SetRemoteText(1, HssNotSupported);
                            SetRemoteText(2, HssNotSupported);
                            if (HssPtpSupportedLocal || HssPtpSupportedRemote)
                            {
                                SetRemoteText(3, HssNotSupported);
                            }
                        }
                        else
                        {
                            SetRemoteText(0, RemoteHssOpMode);
                            SetRemoteText(1, RemoteSerialSyncStat);
                            SetRemoteText(2, RemoteSerialPulseStat);
                            SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_SITE, RemoteHssState.ExternalPulsesDetectionStatus);
                            if (HssPtpSupportedLocal || HssPtpSupportedRemote)
                            {
                                SetRemoteText(3, RemoteEthernetSyncStat);
                            }
                        }

                        break;

                    case GlobalConsts.eSites.LOCAL_SITE:
                        if (LocalHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.INDEPENDENT)
                        {
                            SetLocalText(0, HssIndependent);
                            SetLocalText(1, HssNotSupported);
                            SetLocalText(2, HssNotSupported);
                            if (HssPtpSupportedLocal)
                            {
                                SetLocalText(3, HssNotSupported);
                            }
                        }
                        else
                        {
                            // When rows 0 to 2 already match the current values, all writes are
                            // skipped, including the pulse colour. Row 3 is not compared, so it is
                            // rewritten only together with a change in one of the first three
                            // rows.
                            if (IsStatusesUpdated(GlobalConsts.eSites.LOCAL_SITE))
                            {
                                SetLocalText(0, LocalHssOpMode);
                                SetLocalText(1, LocalSerialSyncStat);
                                SetLocalText(2, LocalSerialPulseStat);
                                if (HssPtpSupportedLocal)
                                {
                                    SetLocalText(3, LocalEthernetSyncStat);
                                }
                                SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_SITE, LocalHssState.ExternalPulsesDetectionStatus);
                            }
                        }
                        break;

                    case GlobalConsts.eSites.REMOTE_SITE:
                        if (RemoteHssState.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.INDEPENDENT)
                        {
                            SetRemoteText(0, HssIndependent);
                            SetRemoteText(1, HssNotSupported);
                            SetRemoteText(2, HssNotSupported);
                            if (HssPtpSupportedRemote)
                            {
                                SetRemoteText(3, HssNotSupported);
                            }
                        }
                        else
                        {
                            // Same change check for the remote column; when nothing in rows 0 to 2
                            // differs, the Ethernet row and the pulse colour are left as they are.
                            if (IsStatusesUpdated(GlobalConsts.eSites.REMOTE_SITE))
                            {
                                SetRemoteText(0, RemoteHssOpMode);
                                SetRemoteText(1, RemoteSerialSyncStat);
                                SetRemoteText(2, RemoteSerialPulseStat);
                                if (HssPtpSupportedRemote)
                                {
                                    SetRemoteText(3, RemoteEthernetSyncStat);
                                }
                                SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_SITE, RemoteHssState.ExternalPulsesDetectionStatus);
                            }
                        }
                        break;
                }

                // Has an effect only in the two-site view. It runs after every update so that the
                // master/slave backgrounds follow the newest operating states.
                SetHubSiteMasterColor();
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        #endregion

        #region Misc private methods

        // Set text to header
        private void SetHeaderText(string text, int column)
        {
            // A Graphics object from this control is needed only for MeasureString; the finally
            // block disposes it on every path.
            Graphics g = this.CreateGraphics();
            var headerText = new StringBuilder(text);

            try
            {
                // The header is kept unchanged when the column is at least as wide as the text
                // plus one "W". Otherwise characters are removed from the end until the text plus
                // "...W" fits, and then "..." is appended. Example with assumed measures: column
                // 163, text 170 and "...W" 25, so characters are dropped until the text is at most
                // 138 wide.
                if (HSSStatusList.Columns[column].Width >= g.MeasureString(text, HSSStatusList.Font).Width + g.MeasureString("W", HSSStatusList.Font).Width)
                    return;
                //create a space.
                float strech = g.MeasureString("...W", HSSStatusList.Font).Width;
                // If the column is too narrow even for the ellipsis space, removal can run down to
                // an empty builder, where Remove throws. The catch then restores the full,
                // unshortened text.
                while (HSSStatusList.Columns[column].Width < g.MeasureString(headerText.ToString(), HSSStatusList.Font).Width + strech)
                {
                    headerText.Remove(headerText.Length - 1, 1);
                }
                headerText.Append("...");
                HSSStatusList.Columns[column].Text = headerText.ToString();
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                HSSStatusList.Columns[column].Text = text;
            }
            finally
            {
                g.Dispose();
            }
        }

        // Creates tooltip text
        private string GetTooltip(string p_currentText)
        {
            try
            {
                // Maps each known pulse-status display text to its longer explanatory message.
                // Text that matches none of them is returned unchanged, and an exception yields an
                // empty tooltip.
                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_DETECTED)
                    return GlobalResource.ctlHSSStatusListMsg_Detected;

                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING)
                    return GlobalResource.ctlHSSStatusListMsg_Generating;

                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING_AND_DETECTED)
                    return GlobalResource.ctlHSSStatusListMsg_GeneratingDetected;

                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_GENERATING_AND_IMPROPER_DETECTED)
                    return GlobalResource.ctlHSSStatusListMsg_GeneratingImproperDetected;

                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_IMPROPER_DETECTED)
                    return GlobalResource.ctlHSSStatusListMsg_ImproperDetected;

                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_NOT_DETECTED)
                    return GlobalResource.ctlHSSStatusListMsg_NotDetected;

                if (p_currentText == GlobalConsts.HSS_EXT_PULSES_DISPLAY_MULTIPLE_SOURCES_DETECTED)
                    return GlobalResource.ctlHSSStatusListMsg_MultipleSourceDetected;

                return p_currentText;
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return string.Empty;
            }
        }

        // Determines how wide our columns should be.  A column that contains text needs to be a bit
        // wider than a column that contains simple ascii bytes
        private int GetColumnSize(ref int textColumnWidth)
        {
            try
            {
                // The label column is 95 wide with small screen fonts and 108 otherwise, passed
                // back through the ref parameter. The data columns share the rest: with Width 434
                // and 108, two sites get Math.Round(326 / 2) = 163 each and a single site gets
                // 326. Math.Round rounds halves to even, so with Width 435 each of the two columns
                // gets 164.
                textColumnWidth = GlobalMethods.IsScreenFontSmall() ? 95 : 108;

                int listWidth = this.Width;
                if (m_displayedSites == GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE)
                    return Convert.ToInt32(Math.Round((listWidth - textColumnWidth) / (double)2));
                // Only NEITHER_SITE falls through to the error log, because it has no data column;
                // the full control width is then returned.
                if (m_displayedSites != GlobalConsts.eSites.NEITHER_SITE)
                    return listWidth - textColumnWidth;

                ErrorLogger.addToLog("ERROR - GetColumnSize did not return correct value", string.Empty);
                return this.Width;
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return this.Width;
            }
        }

        /// <summary>
        /// Checks if statuses for the updated site were updated.
        /// </summary>
        /// <param name="updatedSite">Information about site that should be checked.</param>
        /// <returns>Boolean. If some values were changed it returns true. Otherwise returns false.</returns>
        private bool IsStatusesUpdated(GlobalConsts.eSites updatedSite)
        {
            try
            {
                // Compares rows 0 to 2 of the site's column with the current display values; any
                // difference means the list is out of date. An empty list reads as empty strings,
                // which differ from any non-empty value. Any other site value returns false, and
                // an exception returns true so that the caller attempts the write anyway.
                switch (updatedSite)
                {
                    case GlobalConsts.eSites.LOCAL_SITE:
                        if (GetLocalText(0) != LocalHssOpMode ||
                                GetLocalText(1) != LocalSerialSyncStat ||
                                GetLocalText(2) != LocalSerialPulseStat)
                            return true;
                        break;

                    case GlobalConsts.eSites.REMOTE_SITE:
                        if (GetRemoteText(0) != RemoteHssOpMode ||
                                GetRemoteText(1) != RemoteSerialSyncStat ||
                                GetRemoteText(2) != RemoteSerialPulseStat)
                            return true;
                        break;
                }

                return false;
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return true;
            }
        }

        #endregion

        #region ListView operator[]

        private string GetRemoteText(int num)
        {
            // Reads one site's cell in a given row. On an empty list reads return an empty string
            // and writes are dropped, but a row index past the last existing row still throws.
            return (HSSStatusList.Items.Count == 0) ? String.Empty : HSSStatusList.Items[num].SubItems[m_remoteSubItemIndex].Text;
        }

        private string GetLocalText(int num)
        {
            return (HSSStatusList.Items.Count == 0) ? String.Empty : HSSStatusList.Items[num].SubItems[m_localSubItemIndex].Text;
        }

        private void SetRemoteText(int num, string val)
        {
            if (HSSStatusList.Items.Count == 0)
                return;

            HSSStatusList.Items[num].SubItems[m_remoteSubItemIndex].Text = val;
        }

        private void SetLocalText(int num, string val)
        {
            if (HSSStatusList.Items.Count == 0)
                return;

            HSSStatusList.Items[num].SubItems[m_localSubItemIndex].Text = val;
        }

        #endregion

        #region Create Views

        /// <summary>
        /// Displayed sites need their device reflectors, and supported sites need their HSS states.
        /// NEITHER_SITE in either argument adds no requirement, so it passes both checks.
        /// </summary>
        private bool IsDataValid(GlobalConsts.eSites pdisplayedSites, GlobalConsts.eSites supportedSites)
        {
            switch (pdisplayedSites)
            {
                case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                    if (Link.LocalDeviceReflector == null || Link.RemoteDeviceReflector == null)
                        return false;
                    break;

                case GlobalConsts.eSites.LOCAL_SITE:
                    if (Link.LocalDeviceReflector == null)
                        return false;
                    break;

                case GlobalConsts.eSites.REMOTE_SITE:
                    if (Link.RemoteDeviceReflector == null)
                        return false;
                    break;
            }

            switch (supportedSites)
            {
                case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                    if (LocalHssState == null || RemoteHssState == null)
                        return false;
                    break;

                case GlobalConsts.eSites.LOCAL_SITE:
                    if (LocalHssState == null)
                        return false;
                    break;

                case GlobalConsts.eSites.REMOTE_SITE:
                    if (RemoteHssState == null)
                        return false;
                    break;
            }

            return true;
        }

        /// <summary>
        /// Builds the label column plus one column per device, headed by the reflector names. Each
        /// supported site's column is filled from live state and the other from placeholders. The
        /// Ethernet row is added when either site supports PTP, or, when neither site is supported,
        /// when the local site does. A full two-site update and per-cell fonts follow.
        /// </summary>
        private void CreateBothSitesView(int columnWidth, int textColumnWidth)
        {
            try
            {
                ListViewMakeColumnHeaders(
                                        _status, textColumnWidth, HorizontalAlignment.Center,
                                        Link.LocalDeviceReflector.Name, columnWidth, HorizontalAlignment.Center,
                                        Link.RemoteDeviceReflector.Name, columnWidth, HorizontalAlignment.Center);

                switch (m_supportedSites)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                        ListViewMakeRow(_operation, LocalHssOpMode, RemoteHssOpMode);
                        ListViewMakeRow(SynchStatTextAny, LocalSerialSyncStat, RemoteSerialSyncStat);
                        ListViewMakeRow(SynchPulsesTextAny, LocalSerialPulseStat, RemoteSerialPulseStat);
                        if (HssPtpSupportedLocal || HssPtpSupportedRemote)
                        {
                            ListViewMakeRow(_ethernetStatus, LocalEthernetSyncStat, RemoteEthernetSyncStat);
                        }
                        SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_SITE, LocalHssState.ExternalPulsesDetectionStatus);
                        SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_SITE, RemoteHssState.ExternalPulsesDetectionStatus);
                        break;

                    case GlobalConsts.eSites.LOCAL_SITE:
                        ListViewMakeRow(_operation, LocalHssOpMode, HssIndependent);
                        ListViewMakeRow(SynchStatTextLocal, LocalSerialSyncStat, HssNotSupported);
                        ListViewMakeRow(SynchPulsesTextLocal, LocalSerialPulseStat, HssNotSupported);
                        if (HssPtpSupportedLocal)
                        {
                            ListViewMakeRow(_ethernetStatus, LocalEthernetSyncStat, HssNotSupported);
                        }
                        SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_SITE, LocalHssState.ExternalPulsesDetectionStatus);
                        break;

                    case GlobalConsts.eSites.REMOTE_SITE:
                        ListViewMakeRow(_operation, HssIndependent, RemoteHssOpMode);
                        ListViewMakeRow(SynchStatTextRemote, HssNotSupported, RemoteSerialSyncStat);
                        ListViewMakeRow(SynchPulsesTextRemote, HssNotSupported, RemoteSerialPulseStat);
                        if (HssPtpSupportedRemote)
                        {
                            ListViewMakeRow(_ethernetStatus, HssNotSupported, RemoteEthernetSyncStat);
                        }
                        SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_SITE, RemoteHssState.ExternalPulsesDetectionStatus);
                        break;

                    case GlobalConsts.eSites.NEITHER_SITE:
                        ListViewMakeRow(_operation, HssIndependent, HssNotSupported);
                        ListViewMakeRow(SynchStatTextAny, HssNotSupported, HssNotSupported);
                        ListViewMakeRow(SynchPulsesTextAny, HssNotSupported, HssNotSupported);
                        if (HssPtpSupportedLocal)
                        {
                            ListViewMakeRow(_ethernetStatus, HssNotSupported, HssNotSupported);
                        }
                        break;
                }

                // Refreshes every cell immediately after the rows are built, which also applies
                // the background colours. This reads both HSS states.
                UpdateHssStatusList(GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE);

                // Each label cell gets a new 9-point font and each data cell an 8-point one, using
                // the list's font family and the same character-set value as the designer font.
                // These fonts take effect only because the rows were made with
                // UseItemStyleForSubItems set to false.
                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[0].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 9f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[1].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 8f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
                // Subitem 2 exists only in this two-site layout.
                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[2].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 8f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Single-column remote layout, where m_remoteSubItemIndex is 1. The column is filled from
        /// live rows whenever the remote site is supported, and from placeholders otherwise. The
        /// Ethernet row is added when either side supports PTP in the live case, and when the local
        /// side does in the placeholder case.
        /// </summary>
        private void CreateRemoteSiteView(int columnWidth, int textColumnWidth)
        {
            try
            {
                ListViewMakeColumnHeaders(
                                        _status, textColumnWidth, HorizontalAlignment.Center,
                                        Link.RemoteDeviceReflector.Name, columnWidth, HorizontalAlignment.Center);

                switch (m_supportedSites)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                    case GlobalConsts.eSites.REMOTE_SITE:
                        ListViewMakeRow(_operation, RemoteHssOpMode);
                        ListViewMakeRow(SynchStatTextRemote, RemoteSerialSyncStat);
                        ListViewMakeRow(SynchPulsesTextRemote, RemoteSerialPulseStat);
                        if (HssPtpSupportedLocal || HssPtpSupportedRemote)
                        {
                            ListViewMakeRow(_ethernetStatus, RemoteEthernetSyncStat);
                        }
                        SetExternalPulsesColor(GlobalConsts.eSites.REMOTE_SITE, RemoteHssState.ExternalPulsesDetectionStatus);
                        break;

                    case GlobalConsts.eSites.NEITHER_SITE:
                    case GlobalConsts.eSites.LOCAL_SITE:
                        ListViewMakeRow(_operation, HssIndependent);
                        ListViewMakeRow(SynchStatTextRemote, HssNotSupported);
                        ListViewMakeRow(SynchPulsesTextRemote, HssNotSupported);
                        if (HssPtpSupportedLocal)
                        {
                            ListViewMakeRow(_ethernetStatus, HssNotSupported);
                        }
                        break;
                }

                // Runs the remote branch of UpdateHssStatusList, which writes only where the cells
                // differ from the current state.
                UpdateHssStatusList(GlobalConsts.eSites.REMOTE_SITE);

                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[0].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 9f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
                // Only the label column and a single data column exist, so fonts are set for
                // subitem 0 and, through the index field, subitem 1.
                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[m_remoteSubItemIndex].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 8f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Local mirror of CreateRemoteSiteView. The live-data branch adds the Ethernet row only
        /// for local PTP support.
        /// </summary>
        private void CreateLocalSiteView(int columnWidth, int textColumnWidth)
        {
            try
            {
                ListViewMakeColumnHeaders(
                                        _status, textColumnWidth, HorizontalAlignment.Center,
                                        Link.LocalDeviceReflector.Name, columnWidth, HorizontalAlignment.Center);

                switch (m_supportedSites)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                    case GlobalConsts.eSites.LOCAL_SITE:
                        ListViewMakeRow(_operation, LocalHssOpMode);
                        ListViewMakeRow(SynchStatTextLocal, LocalSerialSyncStat);
                        ListViewMakeRow(SynchPulsesTextLocal, LocalSerialPulseStat);
                        if (HssPtpSupportedLocal)
                        {
                            ListViewMakeRow(_ethernetStatus, LocalEthernetSyncStat);
                        }
                        SetExternalPulsesColor(GlobalConsts.eSites.LOCAL_SITE, LocalHssState.ExternalPulsesDetectionStatus);
                        break;

                    case GlobalConsts.eSites.NEITHER_SITE:
                    case GlobalConsts.eSites.REMOTE_SITE:
                        ListViewMakeRow(_operation, HssIndependent);
                        ListViewMakeRow(SynchStatTextLocal, HssNotSupported);
                        ListViewMakeRow(SynchPulsesTextLocal, HssNotSupported);
                        if (HssPtpSupportedLocal)
                        {
                            ListViewMakeRow(_ethernetStatus, HssNotSupported);
                        }
                        break;
                }

                // Runs the local branch of UpdateHssStatusList, which writes only where the cells
                // differ from the current state.
                UpdateHssStatusList(GlobalConsts.eSites.LOCAL_SITE);

                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[0].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 9f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
                this.HSSStatusList.Items.OfType<ListViewItem>().ForEach(a =>
                    a.SubItems[m_localSubItemIndex].Font = new System.Drawing.Font(HSSStatusList.Font.Name, 8f,
                System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point,
                ((byte)(177))));
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Sets up the control. It returns false when IsDataValid fails or any step throws, and
        /// true once the view is built and the handlers are attached.
        /// </summary>
        public bool InitHSSStatusList(GlobalConsts.eSites pdisplayedSites, GlobalConsts.eSites supportedSites)
        {
            try
            {
                if (!IsDataValid(pdisplayedSites, supportedSites))
                    return false;

                // Stored before the view is built, because GetColumnSize, the Create*View methods,
                // the colour methods and the later handlers all read these fields.
                m_displayedSites = pdisplayedSites;
                m_supportedSites = supportedSites;

                // In the two-site view the indexes keep their values of 1 and 2. A single-site
                // view places its column at subitem 1.
                if (m_displayedSites != GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE)
                {
                    if (m_displayedSites == GlobalConsts.eSites.LOCAL_SITE)
                    {
                        m_localSubItemIndex = 1;
                    }
                    else if (m_displayedSites == GlobalConsts.eSites.REMOTE_SITE)
                    {
                        m_remoteSubItemIndex = 1;
                    }
                }

                this.HSSStatusList.View = System.Windows.Forms.View.Details;
                // Clears only the rows; ListViewMakeColumnHeaders clears and recreates the
                // columns.
                this.HSSStatusList.Items.Clear();

                // Matches the list to the control's width, which GetColumnSize then divides among
                // the columns.
                HSSStatusList.Width = this.Width;

                int textColumnWidth = 0;
                int columnWidth = GetColumnSize(ref textColumnWidth);

                switch (m_displayedSites)
                {
                    case GlobalConsts.eSites.LOCAL_AND_REMOTE_SITE:
                        CreateBothSitesView(columnWidth, textColumnWidth);
                        break;

                    case GlobalConsts.eSites.LOCAL_SITE:
                        CreateLocalSiteView(columnWidth, textColumnWidth);
                        break;

                    case GlobalConsts.eSites.REMOTE_SITE:
                        CreateRemoteSiteView(columnWidth, textColumnWidth);
                        break;
                }

                // Height is the row height times the row count plus 1.5. Example: three rows 17
                // high give 17 × 4.5 = 76.5, and Convert.ToInt32 rounds halves to even, giving 76.
                // At least one row is needed, otherwise Items[0] throws and the method returns
                // false.
                HSSStatusList.Height = Convert.ToInt32(this.HSSStatusList.Items[0].Bounds.Height * (this.HSSStatusList.Items.Count + 1.5));

                // Handlers are attached last, after the rows they write into have been created.
                AddHandlers();
                return true;
            }
            catch (System.Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            // Reached only after the catch has logged an exception.
            return false;
        }

        #endregion

        #region Component Designer generated code
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // Handlers are released only on explicit disposal and inside the components check.
            // components is set by InitializeComponent, which both constructors call.
            if (disposing)
            {
                if (components != null)
                {
                    // Dispose other objects.
                    components.Dispose();
                    // Unsubscribing stops the reflectors and state machines from holding
                    // references to this control's handlers and calling them after disposal.
                    RemoveHandlers();
                }
            }
            // Call base class implementation.
            base.Dispose(disposing);
        }

        /// <summary> 
        /// Required designer variable.
        /// </summary>

        private System.ComponentModel.IContainer components;

        /// <summary>
        /// Both are internal, so other code in the same assembly can reach the list and tooltip
        /// directly.
        /// </summary>
        internal System.Windows.Forms.ListView HSSStatusList;
        internal System.Windows.Forms.ToolTip HSSToolTip;

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.HSSStatusList = new System.Windows.Forms.ListView();
            this.HSSToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // HSSStatusList
            // 
            this.HSSStatusList.Font = new System.Drawing.Font("Tahoma", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.HSSStatusList.GridLines = true;
            this.HSSStatusList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable;
            this.HSSStatusList.Location = new System.Drawing.Point(0, 0);
            this.HSSStatusList.Name = "HSSStatusList";
            this.HSSStatusList.Scrollable = false;
            this.HSSStatusList.Size = new System.Drawing.Size(434, 68);
            this.HSSStatusList.TabIndex = 0;
            this.HSSStatusList.UseCompatibleStateImageBehavior = false;
            this.HSSStatusList.View = System.Windows.Forms.View.Details;
            this.HSSStatusList.MouseMove += new System.Windows.Forms.MouseEventHandler(this.HSSStatusList_MouseMove);
            // 
            // ctlHSSStatusList
            // 
            this.Controls.Add(this.HSSStatusList);
            this.Name = "ctlHSSStatusList";
            this.Size = new System.Drawing.Size(434, 68);
            this.ResumeLayout(false);

        }
        #endregion

    }
}
