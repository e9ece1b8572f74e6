using System;
using System.ComponentModel;
using System.Windows.Forms;
using LogoFX.Core;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALCommon.Converters;

namespace BraveRo.Forms.HSS
{
    public class HsctDeviceStatus: UserControl 
    {
        #region Private fields

        readonly HssProtocolsConverter _converter;

        #endregion

        #region c'tor

        public HsctDeviceStatus()
        {
            InitializeComponent();
            _converter = new HssProtocolsConverter();
            _clearCountersToolTip.SetToolTip(btnResetSeconds, @"Clear counter value");
        }

        #endregion

        #region Exposed props

        public Action SetResetSeconds { get; set; }

        #endregion

        #region Exposed methods

        public void UpdateMonitorData(CHSSState state)
        {
            lblProtocolTxt.Text = _converter.Convert(state.DesiredSyncProto, null, null, null).ToString();
            lblEhsmIpAddrTxt.Text = state.EhsmIpAddress;
            lblSyncSeconds.Text = state.SyncSeconds.ToString();
            lblDelayTxt.Text = state.DelayToEhsm == int.MaxValue ? GlobalResource.frmInventoryMsg_NA : state.DelayToEhsm.ToString();
        }

        #endregion
        #region Private methods

        #region UI event handlers

        private void BtnResetSecondsClick(object sender, EventArgs e)
        {
            if (SetResetSeconds != null)
            {
                SetResetSeconds();
            }
        }
        #endregion

        #endregion

        #region Designer generated code
        /// <summary> 
        /// Required designer variable.
        /// </summary>
        private IContainer components = null;

        /// <summary> 
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.lblProtocol = new System.Windows.Forms.Label();
            this.lblSyncState = new System.Windows.Forms.Label();
            this.lblDelay = new System.Windows.Forms.Label();
            this.lblProtocolTxt = new System.Windows.Forms.Label();
            this.lblEhsmIpAddrTxt = new System.Windows.Forms.Label();
            this.lblDelayTxt = new System.Windows.Forms.Label();
            this.lblSyncAcqSecondsTitle = new System.Windows.Forms.Label();
            this.lblSyncSeconds = new System.Windows.Forms.Label();
            this.btnResetSeconds = new System.Windows.Forms.Button();
            this._clearCountersToolTip = new System.Windows.Forms.ToolTip(this.components);
            this.SuspendLayout();
            // 
            // lblProtocol
            // 
            this.lblProtocol.AutoSize = true;
            this.lblProtocol.Font = new System.Drawing.Font("Tahoma", 9F);
            this.lblProtocol.ForeColor = System.Drawing.Color.Black;
            this.lblProtocol.Location = new System.Drawing.Point(3, 6);
            this.lblProtocol.Name = "lblProtocol";
            this.lblProtocol.Size = new System.Drawing.Size(52, 14);
            this.lblProtocol.TabIndex = 0;
            this.lblProtocol.Text = "Protocol";
            // 
            // lblSyncState
            // 
            this.lblSyncState.AutoSize = true;
            this.lblSyncState.Font = new System.Drawing.Font("Tahoma", 9F);
            this.lblSyncState.ForeColor = System.Drawing.Color.Black;
            this.lblSyncState.Location = new System.Drawing.Point(166, 6);
            this.lblSyncState.Name = "lblSyncState";
            this.lblSyncState.Size = new System.Drawing.Size(46, 14);
            this.lblSyncState.TabIndex = 2;
            this.lblSyncState.Text = "HSM IP";
            // 
            // lblDelay
            // 
            this.lblDelay.AutoSize = true;
            this.lblDelay.Font = new System.Drawing.Font("Tahoma", 9F);
            this.lblDelay.ForeColor = System.Drawing.Color.Black;
            this.lblDelay.Location = new System.Drawing.Point(308, 6);
            this.lblDelay.Name = "lblDelay";
            this.lblDelay.Size = new System.Drawing.Size(62, 14);
            this.lblDelay.TabIndex = 4;
            this.lblDelay.Text = "Delay [us]";
            // 
            // lblProtocolTxt
            // 
            this.lblProtocolTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblProtocolTxt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblProtocolTxt.Location = new System.Drawing.Point(59, 3);
            this.lblProtocolTxt.Name = "lblProtocolTxt";
            this.lblProtocolTxt.Size = new System.Drawing.Size(101, 20);
            this.lblProtocolTxt.TabIndex = 6;
            this.lblProtocolTxt.TextAlign = System.Drawing.ContentAlignment.BottomCenter;
            // 
            // lblEhsmIpAddrTxt
            // 
            this.lblEhsmIpAddrTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblEhsmIpAddrTxt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblEhsmIpAddrTxt.Location = new System.Drawing.Point(216, 3);
            this.lblEhsmIpAddrTxt.Name = "lblEhsmIpAddrTxt";
            this.lblEhsmIpAddrTxt.Size = new System.Drawing.Size(91, 20);
            this.lblEhsmIpAddrTxt.TabIndex = 7;
            this.lblEhsmIpAddrTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblDelayTxt
            // 
            this.lblDelayTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblDelayTxt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblDelayTxt.Location = new System.Drawing.Point(379, 3);
            this.lblDelayTxt.Name = "lblDelayTxt";
            this.lblDelayTxt.Size = new System.Drawing.Size(45, 20);
            this.lblDelayTxt.TabIndex = 8;
            this.lblDelayTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblSyncAcqSecondsTitle
            // 
            this.lblSyncAcqSecondsTitle.AutoSize = true;
            this.lblSyncAcqSecondsTitle.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblSyncAcqSecondsTitle.Location = new System.Drawing.Point(163, 32);
            this.lblSyncAcqSecondsTitle.Name = "lblSyncAcqSecondsTitle";
            this.lblSyncAcqSecondsTitle.Size = new System.Drawing.Size(128, 13);
            this.lblSyncAcqSecondsTitle.TabIndex = 9;
            this.lblSyncAcqSecondsTitle.Text = "Sync Acquisition seconds";
            // 
            // lblSyncSeconds
            // 
            this.lblSyncSeconds.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblSyncSeconds.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblSyncSeconds.Location = new System.Drawing.Point(295, 32);
            this.lblSyncSeconds.Name = "lblSyncSeconds";
            this.lblSyncSeconds.Size = new System.Drawing.Size(75, 15);
            this.lblSyncSeconds.TabIndex = 10;
            this.lblSyncSeconds.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // btnResetSeconds
            // 
            this.btnResetSeconds.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnResetSeconds.Location = new System.Drawing.Point(379, 28);
            this.btnResetSeconds.Name = "btnResetSeconds";
            this.btnResetSeconds.Size = new System.Drawing.Size(45, 22);
            this.btnResetSeconds.TabIndex = 11;
            this.btnResetSeconds.Text = "clear";
            this.btnResetSeconds.UseVisualStyleBackColor = true;
            this.btnResetSeconds.Click += new System.EventHandler(this.BtnResetSecondsClick);
            // 
            // HsctDeviceStatus
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.btnResetSeconds);
            this.Controls.Add(this.lblSyncSeconds);
            this.Controls.Add(this.lblSyncAcqSecondsTitle);
            this.Controls.Add(this.lblDelayTxt);
            this.Controls.Add(this.lblEhsmIpAddrTxt);
            this.Controls.Add(this.lblProtocolTxt);
            this.Controls.Add(this.lblDelay);
            this.Controls.Add(this.lblProtocol);
            this.Controls.Add(this.lblSyncState);
            this.Name = "HsctDeviceStatus";
            this.Size = new System.Drawing.Size(427, 53);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #endregion

        #region Controls
        private Label lblProtocol;
        private Label lblSyncState;
        private Label lblDelay;
        private Label lblProtocolTxt;
        private Label lblEhsmIpAddrTxt;
        private Label lblDelayTxt;
        private Label lblSyncAcqSecondsTitle;
        private Label lblSyncSeconds;
        private Button btnResetSeconds;
        private ToolTip _clearCountersToolTip;
        #endregion Controls
    }
}
