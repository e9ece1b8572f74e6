/*
 * A user control that shows a device's date and time in two pickers and lets the user pick a new
 * value or use the computer's clock. A timer started in Clock_Load calls ToUpdate about every 900
 * ms to reload the pickers from m_device, or from DateTime.Now when the check box is set. This
 * refresh stops once TimeIsDirty or DateIsDirty shows the user has edited a picker. OK rebuilds
 * m_Date from the pickers, clears IsCanceled and raises WinFormMesage to ask the host to close.
 * Cancel only asks to close, so IsCanceled stays true. The host reads NewDateTime and IsClockDirty
 * afterwards, and must set Device before the first tick.
 */
using System;
using System.Diagnostics;
using System.ComponentModel;
using System.Windows.Forms;
using BraveRo.Events;

namespace BraveRo
{
    public class Clock : UserControl, WmuxDALIntefaces.ISectorDialog
    {
        #region Constants
        private const string CURRENT_FORM_TITLE = "Change Date & Time";
        private const int CURRENT_FORM_HEIGHT = 187;
        private const int CURRENT_FORM_WIDTH = 366;
        private const string WIN_FORM_TITLE = "Change Date & Time";
        private const int WIN_FORM_HEIGHT = 187;
        private const int WIN_FORM_WIDTH = 366;
        #endregion Constants
        #region Fields
        private DateTime m_Date;
        private WmuxDALIntefaces.IDevice m_device;
        private bool TimeIsDirty, DateIsDirty;
        private System.ComponentModel.IContainer components;
        internal System.Windows.Forms.Button btnRefresh;
        internal System.Windows.Forms.Button btnCancel;
        internal System.Windows.Forms.Label lblDT;
        internal System.Windows.Forms.CheckBox chkUsePCTime;
        internal System.Windows.Forms.Button btnSetTime;
        internal System.Windows.Forms.DateTimePicker dtpTime;
        internal System.Windows.Forms.DateTimePicker dtpDate;
        #endregion Fields
        #region Public properties
        /// <summary>
        /// True when either picker was edited or the computer's time was chosen, so choosing
        /// computer time always counts as a change.
        /// </summary>
        public bool IsClockDirty
        {
            get { return TimeIsDirty || DateIsDirty || chkUsePCTime.Checked; }
        }
        public DateTime NewDateTime
        {
            // With the check box set, this returns the moment of the read instead of what the
            // pickers held at OK.
            get
            {
                if (chkUsePCTime.Checked)
                {
                    m_Date = DateTime.Now;
                }
                return m_Date;
            }
        }
        public bool IsCanceled { get; set; }
        #endregion Public properties
        #region Constructor
        public Clock()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }
        #endregion Constructor
        Timer m_timer = new Timer();

        #region Methods
        /// <summary>
        /// Runs on the UI thread because this is a Windows Forms timer, so ToUpdate can touch the
        /// pickers directly.
        /// </summary>
        private void m_timer_Tick(object sender, EventArgs e)
        {
            ToUpdate();
        }

        /// <summary>
        /// Wired to the check box's Click event. Clearing both dirty flags here lets ToUpdate
        /// immediately repaint the pickers from the newly chosen source.
        /// </summary>
        private void chkUsePCTime_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                this.btnRefresh.Enabled = !chkUsePCTime.Checked;
                this.dtpDate.Enabled = !chkUsePCTime.Checked;
                this.dtpTime.Enabled = !chkUsePCTime.Checked;

                TimeIsDirty = false;
                DateIsDirty = false;
                ToUpdate();
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        private void dateTime_ValueChanged(object sender, EventArgs e)
        {
            try
            {
                if (chkUsePCTime.Checked)
                {
                    return;
                }
                // The pickers display the long time and short date formats, so when they show
                // exactly m_Date both flags stay false. The flags are recomputed on each change.
                // Although setting dtpDate first in ToUpdate can briefly mark the time dirty, the
                // second assignment clears it again.
                TimeIsDirty = !dtpTime.Text.Equals(m_Date.ToLongTimeString());
                DateIsDirty = !dtpDate.Text.Equals(m_Date.ToShortDateString());
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Discards the user's edits and reloads the pickers from the current source.
        /// </summary>
        private void btnRefresh_Click(object sender, EventArgs e)
        {
            try
            {
                TimeIsDirty = false;
                DateIsDirty = false;
                ToUpdate();
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        private void btnSetTime_Click(object sender, EventArgs e)
        {
            try
            {
                // FromUpdate's result is not checked, so the close request is sent even if
                // building the date failed.
                FromUpdate();
                IsCanceled = false;
                SendCloseRequest();
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        private void btnCancel_Click(object sender, EventArgs e)
        {
            SendCloseRequest();
        }
        /// <summary>
        /// IsCanceled starts true, so any close other than through OK reads as cancelled.
        /// </summary>
        private void Clock_Load(object sender, EventArgs e)
        {
            IsCanceled = true;
            m_timer.Interval = 900;
            m_timer.Tick += new EventHandler(m_timer_Tick);
            m_timer.Start();
        }
        /// <summary>
        /// Takes date and time from the device and shows them
        /// </summary>
        private void ToUpdate()
        {
            try
            {
                // ths function can change date and time as user interacts with combo boxes
                // so we have to avoid that, by checking the dirty flags
                if ((TimeIsDirty || DateIsDirty))
                {
                    return;
                }

                if (chkUsePCTime.Checked)
                {
                    m_Date = DateTime.Now;
                }
                else
                {
                    // Needs Device to have been set. If m_device is null, the exception is logged
                    // and the pickers keep their last values.
                    m_Date = m_device.DateTimeParams.RealDateTime;
                }
                dtpDate.Value = m_Date;
                dtpTime.Value = m_Date;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        private bool FromUpdate()
        {
            bool success;
            try
            {
                // Takes the day from the date picker and the hour, minute and second from the time
                // picker, dropping milliseconds. The result replaces m_Date, which NewDateTime
                // returns.
                m_Date = new DateTime(dtpDate.Value.Year, dtpDate.Value.Month, dtpDate.Value.Day, dtpTime.Value.Hour, dtpTime.Value.Minute, dtpTime.Value.Second);
                success = true;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                success = false;
            }
            return success;
        }
        private void SendCloseRequest()
        {
            // With no subscriber the request is silently dropped and the control stays open.
            if (WinFormMesage != null)
            {
                WinFormMesage(new WinFormMainEventArgs() { IsCloseRequired = true });
            }
        }
        #endregion Methods
        #region Event handlers
        public event Action<WmuxDALIntefaces.IWinFormMainEventArgs> WinFormMesage;
        #endregion Event handlers
        #region ISectorDialog Members
        public WmuxDALIntefaces.IDevice Device
        {
            set
            {
                m_device = value;
            }
        }
        /// <summary>
        /// The sector is accepted but ignored.
        /// </summary>
        public WmuxDALIntefaces.ISector Sector
        {
            set
            {
            }
        }
        public bool CanClose()
        {
            return true;
        }
        public string WFTitle
        {
            get { return CURRENT_FORM_TITLE; }
        }
        public int WFWidth
        {
            get { return CURRENT_FORM_WIDTH; }
        }
        public int WFHeight
        {
            get { return CURRENT_FORM_HEIGHT; }
        }
        #endregion ISectorDialog Members
        #region Cleanup
        private void CleanUp()
        {
            try
            {
                // The timer is nulled below, so this guard makes a second CleanUp call a no-op.
                if (m_timer == null)
                {
                    return;
                }
                m_timer.Tick -= new EventHandler(m_timer_Tick);
                m_timer.Stop();
                m_timer = null;
            }
            catch (Exception ex)
            {
                WmuxCommonCS.ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Disposes the designer components first and then stops and detaches the timer.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
                CleanUp();
            }
            base.Dispose(disposing);
        }
        #endregion Cleanup

        #region Component Designer generated code
        /// <summary>
        /// Both pickers share dateTime_ValueChanged, so either edit recomputes both dirty flags.
        /// The OK and Cancel buttons also carry DialogResult values for a host form.
        /// </summary>
        private void InitializeComponent()
        {
            this.btnRefresh = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.lblDT = new System.Windows.Forms.Label();
            this.chkUsePCTime = new System.Windows.Forms.CheckBox();
            this.btnSetTime = new System.Windows.Forms.Button();
            this.dtpTime = new System.Windows.Forms.DateTimePicker();
            this.dtpDate = new System.Windows.Forms.DateTimePicker();
            this.SuspendLayout();
            //
            // btnRefresh
            //
            this.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnRefresh.Location = new System.Drawing.Point(2, 103);
            this.btnRefresh.Name = "btnRefresh";
            this.btnRefresh.Size = new System.Drawing.Size(83, 24);
            this.btnRefresh.TabIndex = 47;
            this.btnRefresh.Tag = "genTxt_btnRefresh";
            this.btnRefresh.Text = "&Refresh";
            this.btnRefresh.Click += new System.EventHandler(this.btnRefresh_Click);
            //
            // btnCancel
            //
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnCancel.Location = new System.Drawing.Point(210, 103);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(83, 24);
            this.btnCancel.TabIndex = 48;
            this.btnCancel.Tag = "genTxt_btnCancel";
            this.btnCancel.Text = "&Cancel";
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            //
            // lblDT
            //
            this.lblDT.AutoSize = true;
            this.lblDT.Location = new System.Drawing.Point(2, 25);
            this.lblDT.Name = "lblDT";
            this.lblDT.Size = new System.Drawing.Size(68, 13);
            this.lblDT.TabIndex = 49;
            this.lblDT.Tag = "frmClockTxt_lblDT";
            this.lblDT.Text = "Date && Time:";
            //
            // chkUsePCTime
            //
            this.chkUsePCTime.Location = new System.Drawing.Point(74, 63);
            this.chkUsePCTime.Name = "chkUsePCTime";
            this.chkUsePCTime.Size = new System.Drawing.Size(215, 17);
            this.chkUsePCTime.TabIndex = 45;
            this.chkUsePCTime.Tag = "frmClockTxt_chkUsePCTime";
            this.chkUsePCTime.Text = "Use Managing Computer Time";
            this.chkUsePCTime.Click += new System.EventHandler(this.chkUsePCTime_CheckedChanged);
            //
            // btnSetTime
            //
            this.btnSetTime.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnSetTime.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnSetTime.Location = new System.Drawing.Point(122, 103);
            this.btnSetTime.Name = "btnSetTime";
            this.btnSetTime.Size = new System.Drawing.Size(83, 24);
            this.btnSetTime.TabIndex = 46;
            this.btnSetTime.Tag = "genTxt_btnOk";
            this.btnSetTime.Text = "&OK";
            this.btnSetTime.Click += new System.EventHandler(this.btnSetTime_Click);
            //
            // dtpTime
            //
            this.dtpTime.CustomFormat = "";
            this.dtpTime.Format = System.Windows.Forms.DateTimePickerFormat.Time;
            this.dtpTime.Location = new System.Drawing.Point(186, 23);
            this.dtpTime.MinDate = new System.DateTime(1970, 1, 1, 0, 0, 0, 0);
            this.dtpTime.Name = "dtpTime";
            this.dtpTime.ShowUpDown = true;
            this.dtpTime.Size = new System.Drawing.Size(103, 20);
            this.dtpTime.TabIndex = 44;
            this.dtpTime.ValueChanged += new System.EventHandler(this.dateTime_ValueChanged);
            //
            // dtpDate
            //
            this.dtpDate.CustomFormat = "";
            this.dtpDate.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpDate.Location = new System.Drawing.Point(74, 23);
            this.dtpDate.MinDate = new System.DateTime(1970, 1, 1, 0, 0, 0, 0);
            this.dtpDate.Name = "dtpDate";
            this.dtpDate.Size = new System.Drawing.Size(107, 20);
            this.dtpDate.TabIndex = 43;
            this.dtpDate.ValueChanged += new System.EventHandler(this.dateTime_ValueChanged);
            //
            // Clock
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnRefresh);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.lblDT);
            this.Controls.Add(this.chkUsePCTime);
            this.Controls.Add(this.btnSetTime);
            this.Controls.Add(this.dtpTime);
            this.Controls.Add(this.dtpDate);
            this.Name = "Clock";
            this.Size = new System.Drawing.Size(299, 145);
            this.Load += new System.EventHandler(this.Clock_Load);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
