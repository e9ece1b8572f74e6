using System;
using System.ComponentModel;
using System.Windows.Forms;
using LogoFX.Core;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxDALCommon.Converters;

namespace BraveRo.Forms.HSS
{
    #region HsmDeviceStatus (main class)

    /// <summary>
    /// HSM device status.
    /// </summary>
    public class HsmDeviceStatus : UserControl
    {
        #region Private fields

        readonly HssProtocolsConverter _converter;

        #endregion

        #region c'tor

        public HsmDeviceStatus()
        {
            InitializeComponent();
            _converter = new HssProtocolsConverter();
            btnAdvanced.Enabled = false;
        }
        #endregion

        #region Exposed methods

        public void UpdateMonitorData(CHSSState state)
        {
            lblProtocolTxt.Text = _converter.Convert(state.DesiredSyncProto, null, null, null).ToString();
            lblDomainTxt.Text = string.IsNullOrEmpty(state.HssDomainId) ? GlobalResource.Default : state.HssDomainId;
            btnAdvanced.Enabled = IsHssEnabled(state);
        }

        #endregion

        #region Exposed events

        public event Action AdvancedButtonPressed;
        #endregion

        #region Private methods

        private bool IsHssEnabled(CHSSState state)
        {
            return state.CurrentOperatingState == GlobalConsts.eHSSOperatingStates.HSS_ENABLED ||
                state.IsHssClient ? true : false;
        }

        #region UI event handlers

        private void BtnAdvancedClick(object sender, EventArgs e)
        {
            if (AdvancedButtonPressed != null)
            {
                AdvancedButtonPressed();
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
            this.lblProtocol = new System.Windows.Forms.Label();
            this.lblDomain = new System.Windows.Forms.Label();
            this.btnAdvanced = new System.Windows.Forms.Button();
            this.lblProtocolTxt = new System.Windows.Forms.Label();
            this.lblDomainTxt = new System.Windows.Forms.Label();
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
            // lblDomain
            // 
            this.lblDomain.AutoSize = true;
            this.lblDomain.Font = new System.Drawing.Font("Tahoma", 9F);
            this.lblDomain.ForeColor = System.Drawing.Color.Black;
            this.lblDomain.Location = new System.Drawing.Point(195, 6);
            this.lblDomain.Name = "lblDomain";
            this.lblDomain.Size = new System.Drawing.Size(47, 14);
            this.lblDomain.TabIndex = 2;
            this.lblDomain.Text = "Domain";
            // 
            // btnAdvanced
            // 
            this.btnAdvanced.Location = new System.Drawing.Point(341, 2);
            this.btnAdvanced.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnAdvanced.Name = "btnAdvanced";
            this.btnAdvanced.Size = new System.Drawing.Size(75, 23);
            this.btnAdvanced.TabIndex = 4;
            this.btnAdvanced.Text = "Details ...";
            this.btnAdvanced.UseVisualStyleBackColor = true;
            this.btnAdvanced.Click += new System.EventHandler(this.BtnAdvancedClick);
            // 
            // lblProtocolTxt
            // 
            this.lblProtocolTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblProtocolTxt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblProtocolTxt.Location = new System.Drawing.Point(61, 3);
            this.lblProtocolTxt.Name = "lblProtocolTxt";
            this.lblProtocolTxt.Size = new System.Drawing.Size(120, 20);
            this.lblProtocolTxt.TabIndex = 5;
            this.lblProtocolTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // lblDomainTxt
            // 
            this.lblDomainTxt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            this.lblDomainTxt.ForeColor = System.Drawing.SystemColors.ControlText;
            this.lblDomainTxt.Location = new System.Drawing.Point(248, 3);
            this.lblDomainTxt.Name = "lblDomainTxt";
            this.lblDomainTxt.Size = new System.Drawing.Size(82, 20);
            this.lblDomainTxt.TabIndex = 6;
            this.lblDomainTxt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            // 
            // HsmDeviceStatus
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.lblDomainTxt);
            this.Controls.Add(this.lblProtocolTxt);
            this.Controls.Add(this.btnAdvanced);
            this.Controls.Add(this.lblDomain);
            this.Controls.Add(this.lblProtocol);
            this.Name = "HsmDeviceStatus";
            this.Size = new System.Drawing.Size(430, 27);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        #endregion

        #region Controls
        private Label lblProtocol;
        private Label lblDomain;
        private Button btnAdvanced;
        private Label lblProtocolTxt;
        private Label lblDomainTxt;
        #endregion Controls
    }
    #endregion
}
