/*
 * Runs a dialog that collects diagnostics text section by section and saves it to a text file. On
 * load it builds a checklist of sections. Non-GSS rows carry their step in the Tag; GSS rows are
 * found by their position. Start clears the cancel flag and asks the controller for the first
 * checked row's data. Each answer reaches ResponseDataArrived, possibly off the UI thread, and is
 * posted back to it; there it is appended to a shared StringBuilder, shown on its row, and
 * triggers the request for the next checked row. After the last row the buffer is written to the
 * chosen path and the controls return to idle.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxMVCInterfaces;

namespace BraveRo
{
    public partial class frmGetDiagnostics : FormEx, IGetDiagnosticsViewer
    {
        /// <summary>
        /// Folder the save dialog opens in. It starts as the user's documents folder and then
        /// follows the folder of each file picked.
        /// </summary>
        private string m_Folder = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
        /// <summary>
        /// Holds the text of every section that answered with data during a run. InitProcess
        /// replaces it at each start, and WriteDataToFile empties it and drops it after writing.
        /// </summary>
        private StringBuilder m_stringBuilder = new StringBuilder();
        /// <summary>
        /// Adapter set by SetController. It holds the cancel flag and sends each step's request.
        /// </summary>
        private IGetDiagnosticsViewAdapter m_controller;
        /// <summary>
        /// Passed on to the controller only when the event log step is requested.
        /// </summary>
        private ICollectData m_frmLogger = null;
        // The row whose answer the run waits for (-1: none).
        private int m_runningStep = -1;

        /// <summary>
        /// Controls must exist before the culture is applied, so InitializeComponent runs first.
        /// </summary>
        public frmGetDiagnostics(ICollectData p_frmLogger)
        {
            InitializeComponent();
            UIMethods.ApplyCultureToForm(this);
            m_frmLogger = p_frmLogger;
        }

        #region Methods

        /// <summary>
        /// Builds the full checklist for VSAT, Satellite and TDMA links. System data and event logs
        /// rows are always added first. The link, sites, alarms, PM, monitor, spectrum and HSS rows
        /// follow only when the link or product supports them, so a row's position and its step can
        /// differ.
        /// </summary>
        private void BuildListItemsControl()
        {
            try
            {
                ListViewItem item = CreateListViewItem(GlobalResource.frmInventoryMsg_SysData, eSteps.SYSTEM_INFO);
                ListViewItem item2 = CreateListViewItem(GlobalResource.frmInventoryMsg_EventsLog, eSteps.EVENT_LOGS);

                // Every row starts checked, so a run collects all sections unless the user
                // unchecks some.
                item.Checked = true;
                item.StateImageIndex = 1;
                item2.Checked = true;
                item2.StateImageIndex = 1;

                // Both rows are added before any optional one, so Items[0] always exists when the
                // list height is later taken from it. The list is made as tall as its rows plus
                // one and a half rows: 5 rows of 17 pixels give 17 * 6.5 = 110.5, truncated to
                // 110.
                lvwCollect.Items.AddRange(new ListViewItem[] { item, item2 });

                // Link Information
                if (null != Link.LinkManager)
                {
                    // The link and sites rows need a link manager. The monitor row below uses the
                    // same test, because its request reads LinkManager.MonitorInterval.
                    ListViewItem item0 =
                        CreateListViewItem(GlobalResource.frmInventoryMsg_LinkInfo, eSteps.LINK_INFO);

                    item0.Checked = true;
                    item0.StateImageIndex = 1;
                    lvwCollect.Items.Add(item0);

                    // Sites Information
                    ListViewItem item00 =
                        CreateListViewItem(GlobalResource.frmCnfgMilRTTitle, eSteps.SITES_INFO);
                    item00.Checked = true;
                    item00.StateImageIndex = 1;
                    lvwCollect.Items.Add(item00);
                }

                // Active Alarms Information
                if (Link.LocalProductId != null && Link.LocalProductId.ActiveAlarmsSupported)
                {
                    // The alarms and PM rows depend only on flags of the local product.
                    var item01 =
                        CreateListViewItem(GlobalResource.frmActiveAlarmsTitle, eSteps.ALARMS_INFO);
                    item01.Checked = true;
                    item01.StateImageIndex = 1;
                    lvwCollect.Items.Add(item01);
                }

                // PM Information
                if (Link.LocalProductId != null && Link.LocalProductId.PMSupported)
                {
                    ListViewItem item1 =
                        CreateListViewItem(GlobalResource.frmInventoryMsg_PM, eSteps.PM_INFO);
                    item1.Checked = true;
                    item1.StateImageIndex = 1;
                    lvwCollect.Items.Add(item1);                    
                }

                // Monitor Measurments
                if (null != Link.LinkManager)
                {
                    ListViewItem item3 =
                        CreateListViewItem(GlobalResource.frmOptionsTxt_TP0, eSteps.MONITOR_DATA);
                    item3.Checked = true;
                    item3.StateImageIndex = 1;
                    lvwCollect.Items.Add(item3);
                }

                // Spectrum View Information
                if (IsSpecrumStringRequired)
                {
                    // The spectrum row appears when at least one site supports spectrum analysis
                    // and has it switched on.
                    ListViewItem item4 =
                        CreateListViewItem(GlobalResource.frmSpectrumViewTitle, eSteps.SPECTRUM_INFO);
                    item4.Checked = true;
                    item4.StateImageIndex = 1;
                    lvwCollect.Items.Add(item4);
                }

                // Hss Ethernet information
                if (IsHssEthStringRequired)
                {
                    ListViewItem item5 =
                        CreateListViewItem(GlobalResource.HssOverEthernet, eSteps.HSS_ETHERNET_INFO);
                    item5.Checked = true;
                    item5.StateImageIndex = 1;
                    lvwCollect.Items.Add(item5);
                }

                // Set the height of the listview according to the number of items added.
                lvwCollect.Height = (int)(lvwCollect.Items[0].Bounds.Height * (lvwCollect.Items.Count + 1.5));
            }
            catch (Exception exp)
            {
                // Errors are only logged; rows added before the failure stay in the list.
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Step defaults to null, which GSS rows use and which RowOfStep treats as matching by
        /// position.
        /// </summary>
        private static ListViewItem CreateListViewItem(string title, object step = null)
        {
            // Three cells: section title, an empty cell under the progress icon, and the state
            // text. -1 means no image. The Tag keeps the step the row asks for (GSS rows keep
            // none: each stands at its step's position).
            return new ListViewItem(new[] { title, String.Empty, String.Empty }, -1) { Tag = step };
        }

        /// <summary>
        /// True when the local or the remote site supports spectrum analysis and its operational
        /// state is anything but Disabled. Each side is tested on its own, so one capable site is
        /// enough.
        /// </summary>
        private bool IsSpecrumStringRequired
        {
            get
            {
                var requiredLocal = 
                    (Link.LocalProductId != null && Link.LocalProductId.SpectrumSupported)&&
                    (Link.LocalSiteReflector.SpectrumAnalysis.SpecOperState != CSpectrumAnalysis.eSpectrumOperStates.Disabled);

                var requiredRemote =
                    (Link.RemoteProductId != null && Link.RemoteProductId.SpectrumSupported)&&
                    (Link.RemoteSiteReflector.SpectrumAnalysis.SpecOperState != CSpectrumAnalysis.eSpectrumOperStates.Disabled);

                return requiredLocal || requiredRemote;
            }
        }

        /// <summary>
        /// All three must hold: a master site reflector exists, the master product supports HSS
        /// over Ethernet, and the master's HSS state reports supporting hardware.
        /// </summary>
        private bool IsHssEthStringRequired
        {
            get 
            {                
                return ((null != Link.MasterSiteReflector) && Link.MasterProductId.HssOverTheEthernetSupported)
                    && Link.MasterSiteReflector.HSSState.IsHssEthSupportedHardware;
            }
        }

        /// <summary>
        /// Builds the fixed four-row GSS checklist. Its rows carry no step in the Tag.
        /// GetStepDataGSS casts a row's position straight to eStepsGPS, and RowOfStep matches an
        /// answer's step to the position, so these rows must stay in that enum's order.
        /// </summary>
        private void BuildListItemsControlGSS()
        {
            try
            {
                ListViewItem item = CreateListViewItem(GlobalResource.frmInventoryMsg_SysData);
                ListViewItem item2 = CreateListViewItem(GlobalResource.frmInventoryMsg_EventsLog);

                item.Checked = true;
                item.StateImageIndex = 1;
                item2.Checked = true;
                item2.StateImageIndex = 1;

                lvwCollect.Items.AddRange(new ListViewItem[] { item, item2 });

                // Monitor measurements
                ListViewItem item3 =
                        CreateListViewItem(GlobalResource.frmCnfgMilRTTitle);
                item3.Checked = true;
                item3.StateImageIndex = 1;
                lvwCollect.Items.Add(item3);

                // Alarms
                ListViewItem item4 =
                        CreateListViewItem(GlobalResource.frmActiveAlarmsTitle);
                item4.Checked = true;
                item4.StateImageIndex = 1;
                lvwCollect.Items.Add(item4);

                // Set the height of the listview according to the number of items added.
                lvwCollect.Height = (int)(lvwCollect.Items[0].Bounds.Height * (lvwCollect.Items.Count + 1.5));
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Prepares the form for a run. The cancel flag is cleared first; otherwise a Stop from an
        /// earlier run would make GetStepData return at once. Each row's state text and icon are
        /// reset, and a new buffer replaces the one a finished run leaves null.
        /// </summary>
        private void InitProcess()
        {
            try
            {
                m_controller.ClearCancelled();

                ButtonsState(true);
                sbpReport.Text = "";
                sbpReport.ToolTipText = sbpReport.Text;
                // The grey back colour marks the list as busy; FinishProcess restores the window
                // colour.
                lvwCollect.BackColor = System.Drawing.SystemColors.Control;
                abCollect.Visible = true;

                for (int i = 0; i < lvwCollect.Items.Count; i++)
                {
                    CleanAnimation(i);
                }

                this.m_stringBuilder = new StringBuilder();
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Returns the form to idle after the last row or a Stop. A cancelled run reports an
        /// interruption. A finished run fills the bar to 100, and DoEvents lets that paint before
        /// the bar is hidden and reset.
        /// </summary>
        private void FinishProcess()
        {
            try
            {
                ButtonsState(false);

                if (m_controller.OperationCancelled(false))
                {
                    sbpReport.Text = GlobalResource.frmInventoryMsg_ProcessInterrupted;
                }
                else
                {
                    pbQuery.ProgressBar.Value = 100;
                    sbpReport.Text = GlobalResource.frmInventoryMsg_ProcessCompleted;
                    System.Windows.Forms.Application.DoEvents();
                }

                pbQuery.ProgressBar.Visible = false;
                pbQuery.ProgressBar.Value = 0;
                sbpReport.ToolTipText = sbpReport.Text;

                grpPath.Enabled = true;
                abCollect.Visible = false;
                lvwCollect.BackColor = System.Drawing.SystemColors.Window;
            }
            catch (Exception except)
            {
                ErrorLogger.addToLog(except.StackTrace, except.Message);
            }
        }

        /// <summary>
        /// While a run is going only Stop is enabled. Start, File Path and Close are disabled with
        /// their tooltips cleared, so the target path cannot change and the toolbar cannot close
        /// the form mid-run.
        /// </summary>
        private void ButtonsState(bool bStarted)
        {
            try
            {
                tbbUpload.Enabled = !bStarted;
                mnuUpload.Enabled = !bStarted;
                tbbStop.Enabled = bStarted;
                mnuStop.Enabled = bStarted;
                tbbClose.Enabled = !bStarted;
                mnuClose.Enabled = !bStarted;
                tbbSave.Enabled = !bStarted;
                mnuSave.Enabled = !bStarted;

                tbbUpload.ToolTipText = bStarted ? "" : GlobalResource.frmInventoryMsg_Start;
                tbbClose.ToolTipText = bStarted ? "" : GlobalResource.genTxt_tbtnClose;
                tbbSave.ToolTipText = bStarted ? "" : GlobalResource.frmInventoryMsg_FilePath;
                tbbStop.ToolTipText = bStarted ? "" : GlobalResource.frmInventoryMsg_Stop;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Marks row Index as the one whose answer the run waits for, then shows progress. Value is
        /// the row's place among checked rows, counted from 1, so the bar stays below 100 until
        /// FinishProcess. With 3 checked rows, the second gives 2 * 100 / 4 = 50.
        /// </summary>
        private void StartAnimation(int Index)
        {
            m_runningStep = Index;
            try
            {
                int Value = (lvwCollect.CheckedItems.IndexOf(lvwCollect.Items[Index]) + 1);
                sbpReport.Text = String.Format(GlobalResource.frmInventoryMsg_Steps, Value, lvwCollect.CheckedItems.Count);
                sbpReport.ToolTipText = sbpReport.Text;
                pbQuery.ProgressBar.Value = Value * 100 / (lvwCollect.CheckedItems.Count + 1);
                pbQuery.ProgressBar.Visible = true;

                lvwCollect.Items[Index].SubItems[2].Text = GlobalResource.frmInventoryMsg_Processing;
                // Docks the waiting icon in the empty 16-pixel second column of the running row;
                // the outcome methods below take it out again.
                lvwCollect.AddEmbeddedControl(abCollect, 1, Index, DockStyle.Left);
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Shows the row's outcome after its text was appended: Canceled if a Stop came meanwhile,
        /// otherwise the OK text.
        /// </summary>
        private void FinishAnimation(int Index)
        {
            try
            {
                if (m_controller.OperationCancelled(false))
                {
                    lvwCollect.Items[Index].SubItems[2].Text = GlobalResource.frmInventoryMsg_Canceled;
                    lvwCollect.Items[Index].ForeColor = System.Drawing.SystemColors.WindowText;
                }
                else
                {
                    lvwCollect.Items[Index].SubItems[2].Text = GlobalResource.genTxt_btnOk;
                    lvwCollect.Items[Index].ForeColor = System.Drawing.SystemColors.WindowText;
                }

                // The icon is removed only when a control sits in column 1 of this row, so calling
                // this for a row that never ran leaves the icon where it is.
                if (lvwCollect.GetEmbeddedControl(1, Index) != null)
                {
                    lvwCollect.RemoveEmbeddedControl(abCollect);
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Clears a row's state text and colour; InitProcess calls it for each row before a run.
        /// </summary>
        private void CleanAnimation(int Index)
        {
            try
            {
                lvwCollect.Items[Index].ForeColor = System.Drawing.SystemColors.WindowText;
                lvwCollect.Items[Index].SubItems[2].Text = "";

                if (lvwCollect.GetEmbeddedControl(1, Index) != null)
                {
                    lvwCollect.RemoveEmbeddedControl(abCollect);
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Marks a row red with the error text. Used when the model reports failure or the request
        /// throws.
        /// </summary>
        private void ErrorAnimation(int Index)
        {
            try
            {
                lvwCollect.Items[Index].SubItems[2].Text = GlobalResource.genTxtError;
                lvwCollect.Items[Index].ForeColor = System.Drawing.Color.Red;

                if (lvwCollect.GetEmbeddedControl(1, Index) != null)
                {
                    lvwCollect.RemoveEmbeddedControl(abCollect);
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Used when the model succeeds but returns no text for the section, so nothing is appended
        /// for that row.
        /// </summary>
        private void NotApplicableAnimation(int index)
        {
            try
            {
                lvwCollect.Items[index].SubItems[2].Text = GlobalResource.frmInventoryMsg_NA;
                lvwCollect.Items[index].ForeColor = System.Drawing.SystemColors.WindowText;

                if (lvwCollect.GetEmbeddedControl(1, index) != null)
                {
                    lvwCollect.RemoveEmbeddedControl(abCollect);
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// The help item is hidden when the path is the &lt;NoFile&gt; marker. A path to a file
        /// that does not exist hides the whole Help menu. An existing file shows both, with a
        /// product-named caption.
        /// </summary>
        private void InitHelpMenu()
        {
            try
            {
                if (HelpUtility.HelpPath == "<NoFile>")
                {
                    mnuAppHelp.Visible = false;
                }
                else if (File.Exists(HelpUtility.HelpPath))
                {
                    mnuAppHelp.Visible = true;
                    mnuHelp.Visible = true;
                    mnuAppHelp.Text = GlobalConsts.SeltaVelName + " " + GlobalResource.genTxt_mnuHelp + "...";
                }
                else
                {
                    mnuAppHelp.Visible = false;
                    mnuHelp.Visible = false;
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Starts a run from the first row. If the target file already exists, the user must answer
        /// Yes and the file is deleted first; No leaves the form idle. An exception such as a
        /// failed delete is shown with a prompt to pick a new file, and is logged.
        /// </summary>
        private void StartCollectData()
        {
            try
            {
                tbMain.Focus();

                if (File.Exists(lblFilePath.Text))
                {
                    string strMsg = string.Format(GlobalResource.frmInventoryMsg_FileExists, lblFilePath.Text);
                    System.Windows.Forms.DialogResult result = MessageBox.Show(strMsg, GlobalResource.genTxt_SaveToFile, System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Warning);

                    if (result == System.Windows.Forms.DialogResult.No)
                    {
                        return;
                    }

                    File.Delete(lblFilePath.Text);
                }

                InitProcess();

                // GSS links use the position-based step walk; other link types use the tagged one.
                if (Link.LinkType == GlobalConsts.eProjectType.GSS)
                    GetStepDataGSS(0);
                else
                    GetStepData(0);
            }
            catch (Exception exp)
            {
                MessageBox.Show(exp.Message + GlobalResource.frmInventoryMsg_SelectNewFile,
                    GlobalConsts.SeltaVelName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Requests the data of the first checked row at or after position p_step. The value is
        /// used as a row position, because ResponseDataArrived passes the finished row plus one.
        /// When no checked row is left, the buffer is written to the file, which also ends the run.
        /// </summary>
        private void GetStepData(eSteps p_step)
        {

            int stepIndex = (int)p_step;

            try
            {
                // After a Stop the run just ends here; tbbStop_Click has already reset the form.
                if (m_controller.OperationCancelled(false)) return;

                // Skips unchecked rows. From position 1, with rows 1 and 2 unchecked and row 3
                // checked, stepIndex becomes 3.
                while (stepIndex < lvwCollect.Items.Count && lvwCollect.Items[stepIndex].Checked == false)
                {
                    stepIndex++;
                }

                if (stepIndex >= lvwCollect.Items.Count)
                {
                    // Nothing is written when no row is checked; lvwCollect_ItemCheck keeps Start
                    // disabled in that case.
                    if (lvwCollect.CheckedItems.Count > 0)
                        WriteDataToFile();

                    return;
                }

                // Records the row in m_runningStep before the request goes out, so an answer that
                // comes back at once is still recognised.
                StartAnimation(stepIndex);
                // The row asks for the step kept in its Tag, as rows left out of the list move
                // the later ones up.
                eSteps step = (eSteps)lvwCollect.Items[stepIndex].Tag;
                switch (step)
                {
                    case eSteps.SYSTEM_INFO:
                        m_controller.RequestedSystemData();
                        break;
                    case eSteps.EVENT_LOGS:
                        m_controller.RequestedEventLogsData(this.m_frmLogger);
                        break;
                    case eSteps.LINK_INFO:
                        m_controller.RequestedLinkData();
                        break;
                    case eSteps.SITES_INFO:
                        m_controller.RequestedSitesData();
                        break;
                    case eSteps.ALARMS_INFO:
                        m_controller.RequestedAAData();
                        break;
                    case eSteps.PM_INFO:
                        m_controller.RequestedPMData();
                        break;
                    case eSteps.MONITOR_DATA:
                        // This row exists only when LinkManager is set, so reading its interval
                        // here is covered by the list's build rule.
                        m_controller.RequestedMonitorData(Link.LinkManager.MonitorInterval);
                        break;
                    case eSteps.SPECTRUM_INFO:
                        m_controller.RequestedSpectrumData();
                        break;
                    case eSteps.HSS_ETHERNET_INFO:
                        m_controller.RequestedHssEthernetData();
                        break;
                }

            }
            catch (Exception exp)
            {
                // The row is shown as an error. Only ResponseDataArrived asks for the next row, so
                // the run goes no further from here.
                ErrorAnimation(stepIndex);
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Same walk as GetStepData for GSS rows, except the step is the row's position cast to
        /// eStepsGPS. The switch therefore depends on BuildListItemsControlGSS adding its rows in
        /// that enum's order.
        /// </summary>
        private void GetStepDataGSS(eStepsGPS p_step)
        {

            int stepIndex = (int)p_step;

            try
            {
                if (m_controller.OperationCancelled(false)) return;

                while (stepIndex < lvwCollect.Items.Count && lvwCollect.Items[stepIndex].Checked == false)
                {
                    stepIndex++;
                }

                if (stepIndex >= lvwCollect.Items.Count)
                {
                    if (lvwCollect.CheckedItems.Count > 0)
                        WriteDataToFile();

                    return;
                }

                StartAnimation(stepIndex);

                switch ((eStepsGPS)stepIndex)
                {
                    case eStepsGPS.SYSTEM_INFO:
                        m_controller.RequestedSystemData();
                        break;
                    case eStepsGPS.EVENT_LOGS:
                        m_controller.RequestedEventLogsData(this.m_frmLogger);
                        break;
                    case eStepsGPS.MONITOR_DATA:
                        // The MONITOR_DATA position is served by the sites data request.
                        m_controller.RequestedSitesData();
                        break;
                    case eStepsGPS.ALARMS_INFO:
                        m_controller.RequestedAAData();
                        break;
                }

            }
            catch (Exception exp)
            {
                ErrorAnimation(stepIndex);
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Asks for a target .txt file and returns its full path, or an empty string when the
        /// dialog is cancelled or fails. The chosen folder becomes the next starting folder. An
        /// existing file at that path is deleted here, at once, not when the run starts.
        /// </summary>
        private string SaveToFile()
        {
            try
            {
                this.CommonDialog.Title = GlobalResource.frmInventoryMsg_SaveLinkInfo;
                this.CommonDialog.CheckFileExists = false;
                this.CommonDialog.Filter = "Info File|*.txt";
                this.CommonDialog.FileName = "Diagnostics Information.txt";

                try
                {
                    // Falls back to the documents folder when the remembered folder no longer
                    // exists or cannot be checked.
                    if (Directory.Exists(m_Folder))
                    {
                        this.CommonDialog.InitialDirectory = m_Folder;
                    }
                    else
                    {
                        this.CommonDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                    }
                }
                catch (Exception)
                {
                    this.CommonDialog.InitialDirectory = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal);
                }

                if (this.CommonDialog.ShowDialog() == DialogResult.OK)
                {
                    try
                    {
                        m_Folder = System.IO.Path.GetDirectoryName(CommonDialog.FileName);
                        if (File.Exists(this.CommonDialog.FileName))
                        {
                            File.Delete(this.CommonDialog.FileName);
                        }

                        return this.CommonDialog.FileName;
                    }
                    catch (Exception exp)
                    {
                        ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                        return string.Empty;
                    }
                }

                return string.Empty;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
                return string.Empty;
            }
            finally
            {
                // Runs on every exit path, so the process's working directory is set to the root
                // of drive C whether a file was picked, the dialog was cancelled or an error
                // occurred.
                System.IO.Directory.SetCurrentDirectory("C:\\"); 
            }
        }

        /// <summary>
        /// Ends a completed run: writes the whole buffer to the path in lblFilePath, creating or
        /// overwriting the file, then resets the form and drops the buffer. If writing throws, the
        /// error is only logged and FinishProcess is not reached.
        /// </summary>
        private void WriteDataToFile()
        {
            try
            {
                StreamWriter logfile = File.CreateText(lblFilePath.Text);
                logfile.WriteLine(this.m_stringBuilder);
                logfile.Close();
                logfile = null;

                FinishProcess();
                m_stringBuilder.Remove(0, m_stringBuilder.Length);
                m_stringBuilder = null;
                // A DialogResult of None leaves the modal dialog open after the run.
                DialogResult = DialogResult.None;
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        /// <summary>
        /// Has the same signature as ResponseDataArrived, so the call can be posted to the UI
        /// thread with BeginInvoke.
        /// </summary>
        private delegate void ResponseDataDelegate(StringBuilder p_strBuilder, int p_step, bool p_isSucceed);

        /// <summary>
        /// The row that asked for the step the model answers; a step no row asks for gives the
        /// position past the last row, which no run waits for.
        /// </summary>
        private int RowOfStep(int p_step)
        {
            // Example: in a list without link manager rows, alarms or PM, the spectrum row sits at
            // position 2. An answer for SPECTRUM_INFO then returns 2, whatever that enum value's
            // number is. Untagged GSS rows match when their position equals the step.
            foreach (ListViewItem row in lvwCollect.Items)
            {
                if (row.Tag == null ? row.Index == p_step : (int)(eSteps)row.Tag == p_step)
                    return row.Index;
            }
            return lvwCollect.Items.Count;
        }

        /// <summary>
        /// Called by the model for each finished step, on any thread. Off the UI thread it only
        /// posts itself back to the UI thread. On the UI thread it maps the step to its row,
        /// ignores answers for rows not being waited on, records the outcome and asks for the next
        /// row.
        /// </summary>
        public void ResponseDataArrived(StringBuilder p_strBuilder, int p_step, bool p_isSucceed)
        {
            // Off the UI thread no row lookup is done; the posted call does it with the same
            // p_step.
            int arrivedStep = InvokeRequired ? p_step : RowOfStep(p_step);

            // The model also answers queries that other screens start (a site's discovery or
            // spectrum); only the answer of the running row moves the run on, once, or such an
            // answer would write the file before the run's rows are read.
            if (!InvokeRequired && arrivedStep != m_runningStep)
                return;

            try
            {
                if (this.InvokeRequired)
                {
                    // BeginInvoke does not wait, so the caller's thread continues at once. The
                    // finally block does nothing on this path because InvokeRequired is still
                    // true.
                    this.BeginInvoke(
                        new ResponseDataDelegate(ResponseDataArrived),
                        new object[] { p_strBuilder, p_step, p_isSucceed });
                    return;
                }
                // Cleared before anything else, so a second answer for the same row fails the
                // check above and is ignored.
                m_runningStep = -1;

                // A failed or empty section still passes through finally, which requests the next
                // row, so one bad section does not stop the run.
                if (p_isSucceed == false)
                {
                    ErrorAnimation(arrivedStep);
                    return;
                }

                if (p_strBuilder.Length == 0)
                {
                    NotApplicableAnimation(arrivedStep);
                    return;
                }

                // Sections are appended in the order their answers arrive. That is row order,
                // since only one request is out at a time.
                m_stringBuilder.Append(p_strBuilder.ToString());

                FinishAnimation(arrivedStep);
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
            finally
            {
                // The next request is made only on the UI thread and only when no Stop was made.
                // arrivedStep + 1 is a row position; GetStepData skips unchecked rows from there
                // and writes the file once it passes the last row.
                if (!InvokeRequired)
                {
                    if (m_controller.OperationCancelled(false) == false)
                    {
                        if (Link.LinkType == GlobalConsts.eProjectType.GSS)
                        {
                            // Limits the next position to the enum's member count; the step walks
                            // also stop at the end of the list.
                            if (arrivedStep < Enum.GetNames(typeof(eStepsGPS)).Length)
                                GetStepDataGSS((eStepsGPS)(arrivedStep + 1));
                        }
                        else
                        {
                             if (arrivedStep < Enum.GetNames(typeof(eSteps)).Length)
                                GetStepData((eSteps)(arrivedStep + 1));
                        }
                    }
                }
            }
        }

        #endregion

        #region IGetDiagnosticsViewer members

        /// <summary>
        /// Must be called before the form is used: Start, Stop, Close and Dispose all go through
        /// the controller.
        /// </summary>
        public void SetController(IGetDiagnosticsViewAdapter p_controller)
        {
            this.m_controller = p_controller;
        }

        /// <summary>
        /// Shows the form modally; the call returns only after the form closes.
        /// </summary>
        public void View()
        {
            this.ShowDialog();
        }

        /// <summary>
        /// Component.Dispose runs the Dispose(bool) override, which also disposes the controller.
        /// </summary>
        public void DisposeView()
        {
            base.Dispose();
        }
        #endregion

        #region Events

        /// <summary>
        /// Builds the checklist for the link type: the full list for VSAT, Satellite and TDMA, the
        /// fixed list for GSS, and no rows for any other type. The target path defaults to a fixed
        /// file name in the documents folder.
        /// </summary>
        private void frmGetDiagnostics_Load(object sender, EventArgs e)
        {
            try
            {
                if (Link.LinkType == GlobalConsts.eProjectType.VSAT ||
                    Link.LinkType == GlobalConsts.eProjectType.Satellite ||
                    Link.LinkType == GlobalConsts.eProjectType.TDMA)
                {
                    BuildListItemsControl();
                }
                // GSS.
                if (Link.LinkType == GlobalConsts.eProjectType.GSS)
                {
                    BuildListItemsControlGSS();
                }

                lblFilePath.Text = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\\Diagnostics Information.txt";
                ttPath.SetToolTip(lblFilePath, lblFilePath.Text);

                InitHelpMenu();
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        private void frmGetDiagnostics_KeyUp(object sender, KeyEventArgs e)
        {
            // Key releases go to the shared debug key handler.
            UIMethods.Debug_KeyUpHandler(sender, e);
        }

        private void frmGetDiagnostics_KeyDown(object sender, KeyEventArgs e)
        {
        }

        private void tbbUpload_Click(object sender, EventArgs e)
        {
            StartCollectData();
        }

        private void tbbStop_Click(object sender, EventArgs e)
        {
            // Sets the cancel flag and resets the form at once. An answer that arrives later still
            // matches m_runningStep: its row shows Canceled and no further row is requested.
            m_controller.OperationCancelled(true);
            FinishProcess();
        }

        private void tbbSave_Click(object sender, EventArgs e)
        {
            // A cancelled or failed dialog returns an empty string, which leaves the current path
            // unchanged.
            string strPath = SaveToFile();
            if (!string.IsNullOrEmpty(strPath))
            {
                lblFilePath.Text = strPath;
                ttPath.SetToolTip(lblFilePath, GlobalResource.frmInventoryTxt_lblPath + " " + strPath);
            }
        }

        private void tbbClose_Click(object sender, EventArgs e)
        {
            // Setting the cancel flag before closing makes any pending answer end the run instead
            // of requesting another row.
            m_controller.OperationCancelled(true);
            Close();
        }

        /// <summary>
        /// ItemCheck fires before the check state changes. During a run any change is undone.
        /// Otherwise, checking a row enables Start. Unchecking a row disables Start only when it is
        /// the last checked row: with one row checked, CheckedItems.Count is still 1 while that row
        /// is being unchecked.
        /// </summary>
        private void lvwCollect_ItemCheck(object sender, ItemCheckEventArgs e)
        {
            try
            {
                if (tbbStop.Enabled)
                {
                    e.NewValue = e.CurrentValue;
                }
                else
                {
                    if (e.CurrentValue == CheckState.Unchecked)
                    {
                        tbbUpload.Enabled = true;
                    }
                    else
                    {
                        tbbUpload.Enabled = !(lvwCollect.CheckedItems.Count == 1);
                    }
                    mnuUpload.Enabled = tbbUpload.Enabled;
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        private void frmGetDiagnostics_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                // While a run is going, a close with DialogResult Cancel is refused; the close box
                // of a modal dialog gives that result.
                if (tbbStop.Enabled == true && this.DialogResult == DialogResult.Cancel)
                {
                    e.Cancel = true;
                }
            }
            catch (Exception exp)
            {
                ErrorLogger.addToLog(exp.StackTrace, exp.Message);
            }
        }

        private void mnuAppHelp_Click(object sender, EventArgs e)
        {
            try
            {
                // Any failure to open help is reported to the user as a file that cannot be
                // opened.
                HelpUtility.ShowContextHelp(this, false);
            }
            catch (Exception)
            {
                MessageBox.Show (this, GlobalResource.frmMDIMsg_CannotOpenFile, GlobalConsts.SeltaVelName,
                    MessageBoxButtons.OK,MessageBoxIcon.Error);
            }
        }
        #endregion
    }
}
