/*
 * Shows SNMP traps and internal messages in a read-only, virtual-mode grid, can copy each one to a
 * tab-separated log file, and opens the trap catcher in the background. Every trap passes through
 * RecievedTrapHandler, whether it comes from the catcher's RecievedTrap event, from AddLine or
 * from this control's own status messages. That handler appends a TrapDataObj to m_trapsBuffer and
 * clears m_gridRefreshed. A one-second timer running on the UI thread sees the change and asks the
 * paged grid controller to refresh. The controller's page callback then copies rows out of
 * m_trapsBuffer and scrolls to the newest row. m_trapsBuffer is also the lock object for itself
 * and for m_pointersToDataRows, which keeps arrival order so the oldest trap can be evicted even
 * after the user sorts by a column header.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Net;
using System.Net.Sockets;
using System.Threading;
using WmuxCommonCS;
using Microsoft.Win32;
using System.Net.NetworkInformation;
using System.Drawing;
using IpHlpApidotnet;
using System.ServiceProcess;
using BraveRo.Components.PagedDataGridView;
using WmuxDALIntefaces;
using WmuxMVCInterfaces;
using BraveRo.Interfaces;

namespace BraveRo.Components.TrapViewer
{
    public partial class ctlTrapsViewer : WmuxCommonCS.UserControlEx, ICollectData, ICtlTrapsViewer
    {
        #region Private constants

        /// <summary>
        /// Number of oldest traps fetched from m_pointersToDataRows in each eviction pass of
        /// RecievedTrapHandler; with 1, each pass drops a single trap.
        /// </summary>
        private const int LINES_TO_REMOVE = 1;
        /// <summary>
        /// Also the capacity of m_pointersToDataRows and the initial capacity of m_trapsBuffer.
        /// RecievedTrapHandler evicts until the count is below this before adding, so the buffer
        /// stays at or under it.
        /// </summary>
        private const int MAX_LINES = 5000;				//max lines to display by datagridview
        /// <summary>
        /// Once m_lNumOfLogFiles reaches this, RecievedTrapHandler turns file logging off and adds
        /// a notice to the grid.
        /// </summary>
        private const int MAX_LOG_LINES = 100000;	//max lines in Events logger file
        /// <summary>
        /// Rows per page asked of the page callback built in the constructor.
        /// </summary>
        private const int PAGE_SIZE = 100;
        /// <summary>
        /// In milliseconds: how often m_timer checks whether the grid needs a refresh.
        /// </summary>
        private const int TIMER_INTERVAL = 1000;		//timer resolution

        #endregion

        #region Private members

        /// <summary>
        /// Reset to 0 whenever LogToFile is assigned, including when RecievedTrapHandler turns
        /// logging off after a failure or at the cap.
        /// </summary>
        private int m_lNumOfLogFiles;				//number of lines written to the log file
        /// <summary>
        /// Running trap number written into TrapDataObj.Index and into log lines. It is incremented
        /// before each trap is stored and reset to 0 by ClearLogger.
        /// </summary>
        private long Counter;
        /// <summary>
        /// Log file writer opened through OpenFile and written by RecievedTrapHandler while its
        /// LogToFile is true; closed and disposed in Dispose.
        /// </summary>
        private IOutput m_LoggerOutput;
        private BackgroundWorker m_worker = null;   // for opening the snmp trap catcher service in background
        /// <summary>
        /// Raises RecievedTrap and is opened from the background worker; Dispose detaches the
        /// handler, then closes and disposes it.
        /// </summary>
        private ICTrapCatcherManager m_oTrapCatcher;
        /// <summary>
        /// Supplies the IpAddress, ProjectType and Prefix passed to both catcher open calls.
        /// </summary>
        private WmuxDALIntefaces.ICommunicationAdapter m_adapter;
        /// <summary>
        /// Values match the grid's column order and the indices given to m_gridColumnMapper, so a
        /// header click's column index can be cast straight to this enum.
        /// </summary>
        private enum ColumnIndex
        {
            None = -1,
            Number = 0,
            DateTime = 1,
            Text = 2,
            SiteName = 3,
            SenderIP = 4
        }

        /// <summary>
        /// Shared by the trap handler, the timer and the page callback. False means m_trapsBuffer
        /// changed since the grid last scrolled to its end. Only the delegate posted by the page
        /// callback sets it back to true.
        /// </summary>
        private bool m_gridRefreshed = true;
        /// <summary>
        /// Maps grid column indices 0 to 4 to TrapDataObj properties for the virtual grid.
        /// </summary>
        private readonly GridColumnMapper<TrapDataObj> m_gridColumnMapper;
        private PagedVirtualDataGridController<TrapDataObj> m_gridPagerController;
        /// <summary>
        /// Rows in display order; header clicks reorder it in place. Every read and write of it
        /// locks on this list.
        /// </summary>
        private List<TrapDataObj> m_trapsBuffer;
        /// <summary>
        /// Holds the same objects as m_trapsBuffer in arrival order and is never sorted, so
        /// eviction takes the oldest trap rather than whichever row sorts first.
        /// </summary>
        private CyclicArray<TrapDataObj> m_pointersToDataRows;
        /// <summary>
        /// Holds the ascending arrow at index 0 and the descending arrow at index 1, the order in
        /// which the constructor adds them.
        /// </summary>
        private ImageList m_imgList = null;
        private enum ArrowType
        {
            Ascending,
            Descending
        }
        private System.Timers.Timer m_timer;
        /// <summary>
        /// Column whose header gets an arrow; None until the first header click, so no header shows
        /// one before that.
        /// </summary>
        private ColumnIndex m_sortedColumnIndex = ColumnIndex.None;
        /// <summary>
        /// Each column keeps its own direction flag, toggled only by clicks on that column. All
        /// start false, so the first click on any column sorts it ascending.
        /// </summary>
        private bool m_isAscendingOrderNumber = false;
        private bool m_isAscendingOrderDateTime = false;
        private bool m_isAscendingOrderText = false;
        private bool m_isAscendingOrderSiteName = false;
        private bool m_isAscendingOrderSenderIP = false;

        #endregion

        #region Public construction, initialization and disposing methods

        public ctlTrapsViewer(WmuxDALIntefaces.ICommunicationAdapter p_adapter, ICTrapCatcherManager pTrapCatcherMgr)
        {
            // BuildColumns must run after InitializeComponent, because it overwrites the header
            // texts the designer code sets.
            InitializeComponent();

            m_adapter = p_adapter;
            UIMethods.ApplyCultureToForm(this);
            BuildColumns();
            m_oTrapCatcher = pTrapCatcherMgr;
            // Traps raised by the catcher reach the same handler that AddLine and the worker use.
            m_oTrapCatcher.RecievedTrap += RecievedTrapHandler;

            // The worker first tries the system SNMP trap service. Its completion handler falls
            // back to the internal catcher only when that attempt reports false.
            m_worker = new BackgroundWorker();
            m_worker.DoWork += OpenSNMPServiceCatcher;
            m_worker.RunWorkerCompleted += OpenDartSNMPCatcher;
            
            m_LoggerOutput = new COutput();
            m_gridColumnMapper = new GridColumnMapper<TrapDataObj>();
            // Index order here must match ColumnIndex and the grid's column order.
            m_gridColumnMapper.AddMapping(0,t => t.Index);
            m_gridColumnMapper.AddMapping(1, t => t.DateTime);
            m_gridColumnMapper.AddMapping(2, t => t.Text);
            m_gridColumnMapper.AddMapping(3, t => t.Location);
            m_gridColumnMapper.AddMapping(4, t => t.SenderIP);
            m_pointersToDataRows = new CyclicArray<TrapDataObj>(MAX_LINES);
            m_trapsBuffer = new List<TrapDataObj>(MAX_LINES);
            // The callback gets a page number n and page size s. It returns that page's rows, or
            // null when n*s is past the end. Example with 250 traps and s = 100: page 2 copies
            // indices 200 to 249 into res[0..49] and leaves res[50..99] null; page 3 gives 300 >
            // 250 and returns null.
            m_gridPagerController = new PagedVirtualDataGridController<TrapDataObj>(new PagedVirtualDataGridView<TrapDataObj>(dataGridView1, m_gridColumnMapper), PAGE_SIZE, (n, s) =>
                                                                                                                                                               {
                                                                                                                                                                   if (n * s > m_trapsBuffer.Count)
                                                                                                                                                                   {
                                                                                                                                                                       return null;
                                                                                                                                                                   }
                                                                                                                                                                   var res = new TrapDataObj[s];
                                                                                                                                                                   // j walks the buffer from the page's first index
                                                                                                                                                                   // while i fills res from 0.
                                                                                                                                                                   int j = n*s;
                                                                                                                                                                   // The lock covers only the copy loop. Because j <
                                                                                                                                                                   // Count is checked on each step, a shorter buffer
                                                                                                                                                                   // ends the copy early and leaves the rest of res
                                                                                                                                                                   // null.
                                                                                                                                                                   lock (m_trapsBuffer)
                                                                                                                                                                   for (int i = 0;
                                                                                                                                                                        j < (n + 1)*s &&
                                                                                                                                                                        j < m_trapsBuffer.Count;
                                                                                                                                                                        j++)
                                                                                                                                                                   {
                                                                                                                                                                       res[i] = m_trapsBuffer[j];
                                                                                                                                                                       i++;
                                                                                                                                                                   }
                                                                                                                                                                   // When traps were added since the last scroll, the
                                                                                                                                                                   // jump to the last row is posted to the grid's UI
                                                                                                                                                                   // thread with BeginInvoke. BeginInvoke returns at
                                                                                                                                                                   // once, so the page is returned before the scroll
                                                                                                                                                                   // runs.
                                                                                                                                                                   if (!m_gridRefreshed)
                                                                                                                                                                   {
                                                                                                                                                                       try
                                                                                                                                                                       {
                                                                                                                                                                           dataGridView1.BeginInvoke(
                                                                                                                                                                               new MethodInvoker(
                                                                                                                                                                                   () =>
                                                                                                                                                                                   {
                                                                                                                                                                                       if (dataGridView1.RowCount > 0)
                                                                                                                                                                                       {
                                                                                                                                                                                           dataGridView1.
                                                                                                                                                                                               FirstDisplayedScrollingRowIndex
                                                                                                                                                                                               =
                                                                                                                                                                                               dataGridView1.
                                                                                                                                                                                                   RowCount
                                                                                                                                                                                                   - 1;
                                                                                                                                                                                       }
                                                                                                                                                                                       // The only place m_gridRefreshed becomes true again,
                                                                                                                                                                                       // so m_timer keeps refreshing on each tick until a
                                                                                                                                                                                       // page request has finished this scroll.
                                                                                                                                                                                       m_gridRefreshed =
                                                                                                                                                                                                           true;
                                                                                                                                                                                       return;
                                                                                                                                                                                   }));
                                                                                                                                                                       }
                                                                                                                                                                       catch (Exception ex)
                                                                                                                                                                       {
                                                                                                                                                                           ErrorLogger.
                                                                                                                                                                               addToLog(
                                                                                                                                                                                   ex.
                                                                                                                                                                                       StackTrace,
                                                                                                                                                                                   ex.Message);
                                                                                                                                                                       }
                                                                                                                                                                   }
                                                                                                                                                                   return res;
                                                                                                                                                               });
            // SynchronizingObject = this makes Elapsed run on the control's thread, so
            // m_timer_Elapsed can use dataGridView1 directly.
            m_timer = new System.Timers.Timer(TIMER_INTERVAL);
            m_timer.SynchronizingObject = this;
            m_timer.Elapsed += m_timer_Elapsed;
            m_timer.Start();

            // The magenta transparency matches the background GetArrowBitmap fills each 8x8 arrow
            // with. Ascending is added first so it lands at index 0.
            m_imgList = new ImageList();
            m_imgList.ImageSize = new Size(8, 8);
            m_imgList.TransparentColor = Color.Magenta;
            m_imgList.Images.Add(GetArrowBitmap(ArrowType.Ascending));
            m_imgList.Images.Add (GetArrowBitmap(ArrowType.Descending));

            // Started last, after both worker handlers, the buffers and the pager exist.
            m_worker.RunWorkerAsync();

        }
        protected override void Dispose(bool disposing)
        {
            // Cleanup runs only when disposing and when components exists.
            if (disposing && components != null)
            {
                components.Dispose();
                if (m_LoggerOutput != null)
                {
                    m_LoggerOutput.CloseFile();
                    m_LoggerOutput.Dispose();
                    m_LoggerOutput = null;
                }
                if (m_oTrapCatcher != null)
                {
                    // The handler is detached before CloseSNMPCatcher, so this catcher raises no
                    // more traps into RecievedTrapHandler while the rest is torn down.
                    m_oTrapCatcher.RecievedTrap -= RecievedTrapHandler;
                    m_oTrapCatcher.CloseSNMPCatcher();
                    m_oTrapCatcher.Dispose();
                    m_oTrapCatcher = null;
                }
                if (m_timer != null)
                {
                    m_timer.Stop();
                    m_timer.Dispose();
                    m_timer = null;
                }
                m_trapsBuffer.Clear();
                m_pointersToDataRows.Clear();
                if (m_gridPagerController != null)
                {
                    m_gridPagerController.Dispose();
                }
                // Dropping the virtual row count to 0 empties the grid before the grid itself is
                // disposed.
                dataGridView1.RowCount = 0;
                dataGridView1.Dispose();

            }
            base.Dispose(disposing);
        }
        
        #endregion

        #region Public properties
        /// <summary>
        /// Background colour of the grid's data cells, read and written through DefaultCellStyle.
        /// </summary>
        public Color LoggerBackColor
        {
            get
            {
                return dataGridView1.DefaultCellStyle.BackColor;
            }

            set
            {
                dataGridView1.DefaultCellStyle.BackColor = value;
            }
        }
        /// <summary>
        /// Assigning either value resets the line count, so turning logging back on allows another
        /// MAX_LOG_LINES lines.
        /// </summary>
        public bool LogToFile
        {
            get { return m_LoggerOutput.LogToFile; }
            set { m_lNumOfLogFiles = 0; m_LoggerOutput.LogToFile = value; }
        }
        public string FilePath
        {
            get
            {
                return m_LoggerOutput.FilePath; 
            }
        }
        /// <summary>
        /// Write-only pass-throughs to the trap catcher; this control keeps no copy of the values.
        /// </summary>
        public string Local
        {
            set { m_oTrapCatcher.Local = value; }
        }
        public string Remote
        {
            set { m_oTrapCatcher.Remote = value; }
        }
        public string LocalIP
        {
            set { m_oTrapCatcher.LocalIP = value; }
        }
        public string RemoteIP
        {
            set
            {
                m_oTrapCatcher.RemoteIP = value;
            }
        }
        /// <summary>
        /// Refreshes the virtual grid to the current trap count, scrolls so the last row is visible
        /// and re-reads its first cell. Unlike the timer path, it runs whether or not
        /// m_gridRefreshed is set; header clicks call it after sorting.
        /// </summary>
        public void RefreshViewer()
        {
            m_gridPagerController.RefreshGrid(m_trapsBuffer.Count);
            if (dataGridView1.RowCount > 0)
            {
                dataGridView1.FirstDisplayedScrollingRowIndex = dataGridView1.RowCount - 1;
                dataGridView1.UpdateCellValue(0, dataGridView1.RowCount - 1);
            }
        }
        /// <summary>
        /// Adds a message as if it were a trap, with the internal-source text as the site name and
        /// the given address as the sender. It is also written to the log file while logging is on.
        /// </summary>
        public void AddLine(string sLine, string p_ipAddress, WmuxCommonCS.GlobalConsts.eTrapType p_TrapType)
        {
            RecievedTrapHandler(sLine, p_TrapType, GlobalResource.frmLoggerMsg_Internal,p_ipAddress);
        }
        /// <summary>
        /// Same as the overload above, with an empty sender.
        /// </summary>
        public void AddLine(string sLine, WmuxCommonCS.GlobalConsts.eTrapType p_TrapType)
        {
            RecievedTrapHandler(sLine, p_TrapType, GlobalResource.frmLoggerMsg_Internal, "");
        }
        
        #endregion

        #region Public methods

        /// <summary>
        /// On Yes, both collections are emptied under the lock. The next timer tick then sees a
        /// count mismatch and refreshes the grid to zero rows. Resetting Counter numbers the next
        /// trap 000001.
        /// </summary>
        public void ClearLogger()
        {
            try
            {
                DialogResult result;

                result = MessageBox.Show(WmuxCommonCS.GlobalConsts.WmuxAskClearLog, WmuxCommonCS.GlobalConsts.SeltaVelName, MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                if (result == System.Windows.Forms.DialogResult.Yes)
                {
                    lock (m_trapsBuffer)
                    {
                        m_trapsBuffer.Clear();
                        m_pointersToDataRows.Clear();
                    }
                    // No timer tick can run between the clear and this line, since both run on the
                    // UI thread. So Rows.Count still holds the number of rows shown before the
                    // clear.
                    m_oTrapCatcher.Counter = dataGridView1.Rows.Count;
                    Counter = 0;
                }

            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        /// <summary>
        /// Builds the whole trap list as tab-separated text. The grid's headers come first, then a
        /// severity header that is not a grid column, then one CRLF-terminated line per trap in the
        /// buffer's current order. IsCancelled(false) is checked before every header and every row,
        /// and a cancel returns the text built so far. An exception is logged and the partial text
        /// is returned.
        /// </summary>
        public string RetrieveData(WmuxMVCInterfaces.Cancelled IsCancelled)
        {
            StringBuilder sb = new StringBuilder();
            try
            {
                for (int i = 0; i < dataGridView1.Columns.Count; i++)
                {
                    if(IsCancelled(false))
                    {
                        return sb.ToString();
                    }
                    sb.Append(dataGridView1.Columns[i].HeaderText).Append('\t');
                }
                sb.Append(WmuxCommonCS.GlobalResource.frmHistoryEventsTxt_colSeverity);

              
                sb.Append("\r\n");
             
                // Locked for the whole loop, so a trap arriving on another thread cannot change
                // the list during the enumeration.
                lock (m_trapsBuffer)
                foreach (TrapDataObj dataObj in m_trapsBuffer)
                {
                    if (IsCancelled(false))
                    {
                        return sb.ToString();
                    }
                    sb.Append(dataObj.Index).Append('\t');
                    sb.Append(dataObj.DateTime.ToString()).Append('\t');
                    sb.Append(dataObj.Text).Append('\t');
                    sb.Append(dataObj.Location).Append('\t');
                    sb.Append(dataObj.SenderIP).Append('\t');
                    // Severity comes last to line up with the extra header appended after the grid
                    // columns.
                    sb.Append(dataObj.Severity.ToString());
                    sb.Append("\r\n");

                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            return sb.ToString();
        }
        /// <summary>
        /// Asks for a .txt path, starting in the user's Documents folder, then writes the same
        /// header and row layout as RetrieveData, one WriteLine per line. A file already at the
        /// chosen path is deleted and created again. Errors inside the write are logged and the
        /// rest of the method still runs.
        /// </summary>
        public void Save2File()
        {
            StringBuilder sb = new StringBuilder();
            StreamWriter writer = null;

            try
            {
                //Set up the CommonDialog with appropriate settings and defaults
                CommonDialog.Title = GlobalResource.frmLoggerMsg_SaveEventsLog;
                // Load sets CheckFileExists to true; it is turned off here so a new file name can
                // be typed.
                CommonDialog.CheckFileExists = false;
                CommonDialog.Filter = "Text File|*.txt";
                CommonDialog.FileName = "EventsLogData.txt";
                CommonDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                //Call ShowDialog method to display the dialog
                if (CommonDialog.ShowDialog() == DialogResult.OK)
                {
                    try
                    {
                        if (System.IO.File.Exists(CommonDialog.FileName))
                        {
                            System.IO.File.Delete(CommonDialog.FileName);
                        }
                        writer = System.IO.File.CreateText(CommonDialog.FileName);
                        //Write file header 
                        for (int i = 0; i < dataGridView1.Columns.Count; i++)
                        {
                            sb.Append(dataGridView1.Columns[i].HeaderText).Append('\t');
                        }
                        sb.Append(WmuxCommonCS.GlobalResource.frmHistoryEventsTxt_colSeverity);
                        writer.WriteLine(sb.ToString());
                        // The builder is emptied after the header, and again before each row.
                        sb.Remove(0, sb.Length);
                        //Write lines by order
                        lock (m_trapsBuffer)
                        foreach (TrapDataObj dataObj in m_trapsBuffer)
                        {
                            sb.Remove(0, sb.Length);
                            sb.Append(dataObj.Index).Append('\t');
                            sb.Append(dataObj.DateTime.ToString()).Append('\t');
                            sb.Append(dataObj.Text).Append('\t');
                            sb.Append(dataObj.Location).Append('\t');
                            sb.Append(dataObj.SenderIP).Append('\t');
                            sb.Append(dataObj.Severity.ToString());
                            writer.WriteLine(sb.ToString());
                        }
                        writer.Close();
                    }
                    catch (Exception exc)
                    {
                        ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                    }
                }
                // Runs whether or not the user confirmed the dialog.
                System.IO.Directory.SetCurrentDirectory("C:\\");

            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        #endregion

        #region Logger Output proxy

        /// <summary>
        /// Returns false when no logger exists or closing throws; otherwise returns what the logger
        /// reports.
        /// </summary>
        public bool CloseFile()
        {
            try
            {
                if(m_LoggerOutput!=null)
                return m_LoggerOutput.CloseFile();
                return false;
            }
            catch (Exception)
            {
               
                return false;
            }

        }
        /// <summary>
        /// Delegates with bAppend set to false.
        /// </summary>
        public bool OpenFile(string sFilePath, string Caption)
        {
            return OpenFile(sFilePath, Caption, false);
        }
        public bool OpenFile(string sFilePath)
        {
            return OpenFile(sFilePath, "");
        }
        /// <summary>
        /// The header passed to the logger is built by LogFileCaption from the current grid
        /// headers. An exception is logged and reported as false.
        /// </summary>
        public bool OpenFile(string sFilePath, string Caption, bool bAppend)
        {
            try
            {
                return m_LoggerOutput.OpenFile(sFilePath, LogFileCaption(), bAppend);

            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return false;
            }

        }
        /// <summary>
        /// Joins the grid header texts with tabs and adds no trailing tab. With no columns, the
        /// access at index -1 throws, the error is logged and an empty caption is returned.
        /// </summary>
        private string LogFileCaption()
        {
            StringBuilder sb = new StringBuilder();
            try
            {
                for (int i = 0; i < dataGridView1.Columns.Count - 1; i++)
                {
                    sb.Append(dataGridView1.Columns[i].HeaderText).Append('\t');
                }
                sb.Append(dataGridView1.Columns[dataGridView1.Columns.Count - 1].HeaderText);
                return sb.ToString();
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return "";
            }
        }

        #endregion

        #region Timer event

        /// <summary>
        /// A count mismatch between the buffer and the grid marks the grid stale. Once stale, it is
        /// refreshed on every tick until the page callback's posted scroll sets the flag back.
        /// </summary>
        private void m_timer_Elapsed(object sender, System.Timers.ElapsedEventArgs e)
        {
            if (m_trapsBuffer.Count != dataGridView1.RowCount)
            {
                m_gridRefreshed = false;
            }

            if (!m_gridRefreshed)
            {
                m_gridPagerController.RefreshGrid(m_trapsBuffer.Count);
                if (dataGridView1.RowCount > 0)
                {
                    // Makes the grid re-read the last row's first cell from the virtual source.
                    dataGridView1.UpdateCellValue(0, dataGridView1.RowCount - 1);
                }
            }
        }

        #endregion

        #region UI components handlers

        private void mnuClear_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            ClearLogger();
        }

        /// <summary>
        /// Scales the control by the primary screen's size relative to 1024x768. Example: on a
        /// 1920x1080 screen the factors are 1.875 and 1.40625, so a 711x101 control becomes
        /// 1333x142 after truncation.
        /// </summary>
        private void ctlTrapsViewer_Load(System.Object eventSender, System.EventArgs eventArgs)
        {
            try
            {
                // Save2File sets CheckFileExists back to false before each showing of the dialog.
                CommonDialog.CheckFileExists = true;
                CommonDialog.CheckPathExists = true;
                CommonDialog.OverwritePrompt = true;
                m_lNumOfLogFiles = 0;
                //Dependency change from 1024x768x32bit only to all resolutions
                double height = (double)Screen.PrimaryScreen.Bounds.Height / 768;
                double width = (double)Screen.PrimaryScreen.Bounds.Width / 1024;

                Width = (int)(Width * width);
                Height = (int)(Height * height);
               

            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        private void mnuSaveToFile_Click(System.Object eventSender, System.EventArgs eventArgs)
        {
            Save2File();
        }
        /// <summary>
        /// Casts the clicked column to ColumnIndex, flips that column's own direction and sorts
        /// m_trapsBuffer in place under the lock. Other columns keep their last direction. Example:
        /// the first click on Date sorts ascending, a second click on Date sorts descending, and a
        /// click on Text in between does not reset Date.
        /// </summary>
        private void dataGridView1_ColumnHeaderMouseClick(object sender, DataGridViewCellMouseEventArgs e)
        {
            m_sortedColumnIndex = (ColumnIndex)e.ColumnIndex;
            lock (m_trapsBuffer)
            switch (m_sortedColumnIndex)
            {

                case ColumnIndex.Number:
                    if (m_isAscendingOrderNumber)
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjByIndex(false));
                        m_isAscendingOrderNumber = false;
                    }
                    else
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjByIndex(true));
                        m_isAscendingOrderNumber = true;
                    }
                    break;
                case ColumnIndex.DateTime:
                    if (m_isAscendingOrderDateTime)
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjByDate(false));
                        m_isAscendingOrderDateTime = false;
                    }
                    else
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjByDate(true));
                        m_isAscendingOrderDateTime = true;
                    }
                    break;
                case ColumnIndex.Text:
                    if (m_isAscendingOrderText)
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjByText(false));
                        m_isAscendingOrderText = false;
                    }
                    else
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjByText(true));
                        m_isAscendingOrderText = true;
                    }
                    break;
                case ColumnIndex.SiteName:
                    if (m_isAscendingOrderSiteName)
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjBySiteName(false));
                        m_isAscendingOrderSiteName = false;
                    }
                    else
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjBySiteName(true));
                        m_isAscendingOrderSiteName = true;
                    }
                    break;
                case ColumnIndex.SenderIP:
                    if (m_isAscendingOrderSenderIP)
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjBySender(false));
                        m_isAscendingOrderSenderIP = false;
                    }
                    else
                    {
                        m_trapsBuffer.Sort(new ComparerTrapDataObjBySender(true));
                        m_isAscendingOrderSenderIP = true;
                    }
                    break;
            }
            // Row index -1 is the header row. Repainting the other headers removes the arrow left
            // by the previous sort column.
            for (int i = 0; i < dataGridView1.Columns.Count; i++)
            {
                if (i != (int)m_sortedColumnIndex)
                {
                    dataGridView1.InvalidateCell(i, -1);
                }
            }
            // Reloads pages from the reordered list and scrolls to the last row.
            RefreshViewer();
        }
        private void dataGridView1_CellPainting(object sender, DataGridViewCellPaintingEventArgs e)
        {
            // Only header cells have RowIndex -1; data cells keep the grid's default painting.
            if (e.RowIndex >= 0)
            {
                return;
            }

            // Each header passes its own direction flag. Only the header whose index equals
            // m_sortedColumnIndex gets an arrow.
            switch ((ColumnIndex)e.ColumnIndex)
            {
                case ColumnIndex.Number:
                    PaintSortIconOnColumn(e, m_isAscendingOrderNumber, colNumber.HeaderText, (int)m_sortedColumnIndex == e.ColumnIndex);
                    break;
                case ColumnIndex.DateTime:
                    PaintSortIconOnColumn(e, m_isAscendingOrderDateTime, colDate.HeaderText, (int)m_sortedColumnIndex == e.ColumnIndex);
                    break;
                case ColumnIndex.Text:
                    PaintSortIconOnColumn(e, m_isAscendingOrderText, colText.HeaderText, (int)m_sortedColumnIndex == e.ColumnIndex);
                    break;
                case ColumnIndex.SiteName:
                    PaintSortIconOnColumn(e, m_isAscendingOrderSiteName, colSiteName.HeaderText, (int)m_sortedColumnIndex == e.ColumnIndex);
                    break;
                case ColumnIndex.SenderIP:
                    PaintSortIconOnColumn(e, m_isAscendingOrderSenderIP, colSourceIP.HeaderText, (int)m_sortedColumnIndex == e.ColumnIndex);
                    break;
            }

        }
        /// <summary>
        /// Erases the header cell and draws the arrow if asked. It then draws the header text in
        /// black 8.25pt Tahoma, centred across the cell and 6 pixels below its top. Setting Handled
        /// stops the grid from painting its default header over this.
        /// </summary>
        private void PaintSortIconOnColumn(DataGridViewCellPaintingEventArgs e, bool p_isAscendingOrder, String p_header, bool p_withImage)
        {
// Erase the cell.
            e.PaintBackground(e.ClipBounds, false);

// Draw the sort arrow.
            if (p_withImage)
            {
                Point pt = e.CellBounds.Location; // Upper-left corner
                // Puts the 8-pixel arrow 6 pixels in from the right edge. In a 150-pixel-wide
                // header it starts 136 pixels from the left and 6 pixels from the top.
                int offset = e.CellBounds.Width - m_imgList.ImageSize.Width - 6;
                pt.X += offset;
                pt.Y += 6;
                // Index into m_imgList, chosen from the direction flag.
                int nImageType = 0; //Ascending
                if (!p_isAscendingOrder)
                {
                    nImageType = 1; //Descending
                }
                e.Graphics.DrawImage(m_imgList.Images[nImageType], pt);
            }

// Draw the header text.
            using (Font newFont = new Font("Tahoma", 8.25f))
            {
                SolidBrush foreBrush = new SolidBrush(Color.Black);
                Point pt = e.CellBounds.Location; // Upper-left corner
                SizeF textSize = e.Graphics.MeasureString(p_header, newFont);
                // Example: a 150-pixel cell and text measuring 50 pixels give an X offset of 50.
                int centeredXPosition = (int)((e.CellBounds.Width - textSize.Width) / 2);
                pt.X += centeredXPosition;
                pt.Y += 6;
                e.Graphics.DrawString(p_header, newFont, foreBrush, pt);

// Cancel the paint operation because 
// you are handling it yourself.
                e.Handled = true;
                foreBrush.Dispose();
            }
        }
        /// <summary>
        /// Draws an 8x8 arrow on a magenta background, which m_imgList treats as transparent.
        /// Ascending is a triangle with its base on the bottom row and its tip at the top;
        /// descending has its base on the top row and its tip at the bottom. In both, the left edge
        /// uses the darker system pen, giving a shaded look.
        /// </summary>
        private Bitmap GetArrowBitmap(ArrowType type)
        {
            Bitmap bmap = new Bitmap(8, 8);
            Graphics g = Graphics.FromImage(bmap);
            Pen p1 = SystemPens.ControlDark;
            Pen p2 = SystemPens.ControlDarkDark;
            g.FillRectangle(Brushes.Magenta, 0, 0, 8, 8);
            switch (type)
            {
                case ArrowType.Ascending:
                    g.DrawLine(p1, 0, 7, 7, 7);
                    g.DrawLine(p1, 7, 7, 4, 0);
                    g.DrawLine(p2, 3, 0, 0, 7);
                    break;

                case ArrowType.Descending:
                    g.DrawLine(p1, 4, 7, 7, 0);
                    g.DrawLine(p2, 3, 7, 0, 0);
                    g.DrawLine(p2, 0, 0, 7, 0);
                    break;
            }
            g.Dispose();
            return bmap;
        }
        #endregion

        #region Private methods

        /// <summary>
        /// Replaces the header texts with localized resource strings. LogFileCaption, RetrieveData
        /// and Save2File write these texts as their headers.
        /// </summary>
        private void BuildColumns()
        {
            try
            {
                colNumber.HeaderText = WmuxCommonCS.GlobalResource.frmHistoryEventsTxt_colIndex;
                colDate.HeaderText = WmuxCommonCS.GlobalResource.genDateTime;
                colText.HeaderText = WmuxCommonCS.GlobalResource.frmLoggerMsg_Message;
                colSourceIP.HeaderText = WmuxCommonCS.GlobalResource.frmCnfgMilRTTxt_ColumnHeader3; ;
                colSiteName.HeaderText = WmuxCommonCS.GlobalResource.frmLoggerMsg_TrapSource;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        /// <summary>
        /// Runs on the worker thread and looks up which process holds the UDP trap port on any
        /// local address. If a process other than the two named ones holds it, a critical message
        /// is added and Result is set to true, so the completion handler does not try the internal
        /// catcher. Otherwise Result is true when the service catcher opens, and false, with a
        /// critical message, when it does not.
        /// </summary>
        private void OpenSNMPServiceCatcher(object sender, DoWorkEventArgs e)
        {
            try
            {
                CNetWatcher oNetMon = new CNetWatcher();
                IPEndPoint oLocalEP = new IPEndPoint(IPAddress.Any, this.m_oTrapCatcher.TrapPort);
                IpHlpApidotnet.MIB_EXUDPROW row = oNetMon.GetProcessThatCatchPort(oLocalEP);
                if (row.dwProcessId > 0 && !row.ProcessName.Equals("snmptrap") && !row.ProcessName.Equals("NMSTrapService"))
                {
                    string sMsg = String.Format(WmuxCommonCS.GlobalResource.frmLoggerMsg_CannotBind, this.m_oTrapCatcher.TrapPort, row.ProcessName, row.dwProcessId.ToString());
                    // Called from the worker thread. RecievedTrapHandler does not touch the grid
                    // itself; the timer shows the new row on the UI thread.
                    RecievedTrapHandler(sMsg, WmuxCommonCS.GlobalConsts.eTrapType.Critical, WmuxCommonCS.GlobalResource.frmLoggerMsg_Internal, "");
                    e.Result = true;
                    return;
                }
                if (this.m_oTrapCatcher.OpenSNMPServiceCatcher(m_adapter.IpAddress, m_adapter.ProjectType, m_adapter.Prefix))
                {
                    e.Result = true;
                }
                else
                {
                    RecievedTrapHandler(WmuxCommonCS.GlobalResource.frmLoggerMsg_SnmpTrapServiceFailed, WmuxCommonCS.GlobalConsts.eTrapType.Critical, WmuxCommonCS.GlobalResource.frmLoggerMsg_Internal, "");
                    e.Result = false;
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        /// <summary>
        /// Both handlers are detached first, so this open sequence runs once. When Result is false,
        /// the internal catcher is opened with the same adapter values, and a critical message is
        /// added if that fails too.
        /// </summary>
        private void OpenDartSNMPCatcher(object sender, RunWorkerCompletedEventArgs e)
        {
            try
            {
                this.m_worker.DoWork -= this.OpenSNMPServiceCatcher;
                this.m_worker.RunWorkerCompleted -= this.OpenDartSNMPCatcher;
                if ((bool)e.Result != true)
                {
                    if (!m_oTrapCatcher.OpenDartSNMPCatcher(this.m_adapter.IpAddress, this.m_adapter.ProjectType, this.m_adapter.Prefix))
                    {
                        RecievedTrapHandler(WmuxCommonCS.GlobalResource.frmLoggerMsg_InternalTrapCatcherFailed, WmuxCommonCS.GlobalConsts.eTrapType.Critical, WmuxCommonCS.GlobalResource.frmLoggerMsg_Internal, "");
                    }
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }
        /// <summary>
        /// Adds one trap to the buffer, first evicting the oldest arrival when MAX_LINES is
        /// reached, then writes it to the log file if logging is on. It is called from the catcher
        /// event, AddLine and the background worker, so every buffer change happens under the lock.
        /// </summary>
        private void RecievedTrapHandler(String p_trapText, GlobalConsts.eTrapType p_severity, String p_location, String p_senderIp)
        {
            // The lock covers the whole eviction loop. Example: with 5000 traps, one pass removes
            // the oldest arrival and leaves 4999, and the add below brings the count back to 5000.
            lock (m_trapsBuffer)
            while (m_trapsBuffer.Count >= MAX_LINES)
            {
                TrapDataObj[] pointers = m_pointersToDataRows.GetFirstN(LINES_TO_REMOVE);

                foreach (TrapDataObj pointer in pointers)
                {
                    if (pointer != null)
                    {
                        // List.Remove deletes the first element equal to the pointer, wherever
                        // sorting has moved it.
                        m_trapsBuffer.Remove(pointer);
                    }
                }
                m_gridRefreshed = false;
            }

            // Set when a file-logging problem produces a notice. The finally block then adds that
            // notice to the grid, after the buffer lock has been released.
            bool bIsMessageTooLargeForUI = false;
            String sMessageForUI = "";
            try
            {
                // Example: Counter 42 is stored and logged as 000042.
                Counter++;

                lock (m_trapsBuffer)
                {
                    var dataObj = new TrapDataObj
                                      {
                                          Index = Counter.ToString("000000"),
                                          DateTime = System.DateTime.Now,
                                          Text = p_trapText,
                                          Location = p_location,
                                          SenderIP = p_senderIp,
                                          Severity =p_severity
                                      };

                    m_trapsBuffer.Add(dataObj);
                    m_pointersToDataRows.Add(dataObj);
                    // Cleared on every add, because after an eviction the count stays at MAX_LINES
                    // and the timer's count comparison would not notice the new row.
                    m_gridRefreshed = false;

                }

                try
                {
                    if (m_LoggerOutput.LogToFile)
                    {

                        // Below the cap, one line is written with number, time, text, location,
                        // sender and severity, separated by tabs.
                        if (m_lNumOfLogFiles < MAX_LOG_LINES)
                        {
                            string str = Counter.ToString("000000") + '\t' + System.Convert.ToString(System.DateTime.Now) + '\t' + p_trapText + '\t' + p_location + '\t' + p_senderIp + '\t' + p_severity.ToString();
                            try
                            {
                                bool res = m_LoggerOutput.WriteToFile(str);
                                if (res == false)// could not open file for appending
                                {
                                    // Going through the property turns logging off and also resets
                                    // m_lNumOfLogFiles.
                                    LogToFile = false;

                                    string tMsg = GlobalResource.frmLoggerMsg_CannotWriteEventsLog;
                                     bIsMessageTooLargeForUI = true;
                                     sMessageForUI = tMsg;
                                    m_LoggerOutput.CloseFile();
                                }
                                else
                                {
                                    m_lNumOfLogFiles++;
                                }
                            }
                            catch (Exception exc)
                            {
                                // Any write exception turns logging off. The notice is built from
                                // the exception's HResult: the disk-space wording for the code
                                // tested below, and otherwise the numeric Windows error.
                                LogToFile = false;
                                string hResultText = Convert.ToString(GlobalMethods.HResult(exc));
                                if (hResultText == "-2147024784")//No space avaiable on disk
                                {
                                    str = GlobalResource.frmLoggerMsg_CannotWriteEventsLog + " " + GlobalResource.frmLoggerMsg_NoSpace;
                                }
                                else
                                {
                                    str = GlobalResource.frmLoggerMsg_WindowsError + " " + GlobalMethods.HResult(exc) + ". " + GlobalResource.frmLoggerMsg_CannotWriteEventsLog;
                                }
                                bIsMessageTooLargeForUI = true;
                                sMessageForUI = str;
                                WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                            }


                        }
                        else
                        {
                            // Cap reached: logging is turned off, the file is closed and a notice
                            // with the size-limit text is queued for the grid.
                            LogToFile = false;
                            string tMsg = GlobalResource.frmLoggerMsg_CannotWriteEventsLog + GlobalResource.frmLoggerMsg_MaxFileSize;
                            bIsMessageTooLargeForUI = true;
                            sMessageForUI = tMsg;
                            m_LoggerOutput.CloseFile();


                        }

                    }

                }
                catch (Exception exc)
                {
                    ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
            finally
            {
                try
                {
                    // The notice goes through AddLine, re-entering this method as a Normal trap.
                    // LogToFile is already false by then, so the nested call skips file logging
                    // and queues no further notice.
                    if (bIsMessageTooLargeForUI)
                    {
                        AddLine(sMessageForUI, GlobalConsts.eTrapType.Normal);
                    }
                }
                catch (System.Exception exc)
                {
                    WmuxCommonCS.ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                }

            }
        }
        #endregion
    }
}
