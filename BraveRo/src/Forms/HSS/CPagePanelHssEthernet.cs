/*
 * Shows the master site's HSS ethernet status and writes changed ethernet settings back to a site
 * reflector. The constructor builds the controls and then subscribes to the HSM control's button
 * and to reflector updates. Dispose unsubscribes both. InitPageData and each HSS_MONITOR_IS_STATUS
 * update push the master HSS state into both status controls and show only one of them, chosen by
 * the current operating state. SetHssEhtConfig compares the requested settings with the master's
 * state and commits each changed piece with its own setObjData call.
 */
using System;

using System.ComponentModel;
using System.Windows.Threading;
using WmuxCommonCS;
using WmuxCommonCS;
using WmuxBusinessLogic;
using LogoFX.Core;

namespace BraveRo.Forms.HSS
{
    public class CPagePanelHssEthernet : CPagePanelHSS
    {
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Only one of these two controls is visible at a time: hsmDeviceStatus in the HSM
        /// operating state, hsctDeviceStatus in any other state.
        /// </summary>
        private HsctDeviceStatus hsctDeviceStatus;
        private HsmDeviceStatus hsmDeviceStatus;

        public CPagePanelHssEthernet(object hook)
            : base(hook)
        {
            InitializeComponent();
            // This must follow InitializeComponent, because it dereferences hsmDeviceStatus, which
            // is created there.
            AddInternalHandlers();
        }

        private void AddInternalHandlers()
        {
            hsmDeviceStatus.AdvancedButtonPressed += HsmDeviceStatusOnAdvancedButtonPressed;
            Link.MasterSiteReflector.DataUpdated += MasterSiteReflectorDataUpdated;
        }

        private void MasterSiteReflectorDataUpdated(GlobalConsts.eQueryStages queryStage)
        {
            if (queryStage == GlobalConsts.eQueryStages.HSS_MONITOR_IS_STATUS)
            {
                // The control changes are queued onto the UI thread, so HSSState is read when the
                // action runs, not when the event was raised.
                Dispatch.BeginOnUiThread(() =>
                {
                    var hssState = Link.MasterSiteReflector.HSSState;
                    hsmDeviceStatus.Visible = (GlobalConsts.eHSSOperatingStates.HSM == hssState.CurrentOperatingState);
                    hsctDeviceStatus.Visible = !hsmDeviceStatus.Visible;
                    hsmDeviceStatus.UpdateMonitorData(hssState);
                    hsctDeviceStatus.UpdateMonitorData(Link.MasterSiteReflector.HSSState);
                });
            }
        }

        private void RemoveInternalHandlers()
        {
            // These guards let cleanup run when the control or the reflector is null.
            if (hsmDeviceStatus != null)
            {
                hsmDeviceStatus.AdvancedButtonPressed -= HsmDeviceStatusOnAdvancedButtonPressed;
            }

            if (Link.MasterSiteReflector != null)
            {
                Link.MasterSiteReflector.DataUpdated -= MasterSiteReflectorDataUpdated;
            }
        }

        private void HsmDeviceStatusOnAdvancedButtonPressed()
        {
            var masterSiteHssProtocol = CheckIfHssSupported();
            // ShowDialog blocks until the modal window closes, and then the using block disposes
            // it.
            using (var hsmMonitorWindow = new HsmMonitorWindow(GlobalConsts.eSites.Master, masterSiteHssProtocol))
            {
                hsmMonitorWindow.ShowDialog();
            }
        }

        public override bool InitPageData()
        {
            bool ok = base.InitPageData();
            if (!ok) return false;

            var hssState = Link.MasterSiteReflector.HSSState;

            hsmDeviceStatus.UpdateMonitorData(hssState);
            hsctDeviceStatus.UpdateMonitorData(hssState);
            hsmDeviceStatus.Visible = (GlobalConsts.eHSSOperatingStates.HSM == hssState.CurrentOperatingState);
            hsctDeviceStatus.Visible = !hsmDeviceStatus.Visible;

            return true;
        }

        /// <summary>
        /// When isMasterSlaveSwiched is true, the slave reflector is written and each setting is
        /// sent unconditionally. Otherwise only values that differ from the master's current state
        /// are sent. Each setter is followed by its own setObjData. Results combine with &amp;=, so
        /// a failed write does not stop later writes but makes the result false.
        /// </summary>
        protected override bool SetHssEhtConfig(bool isMasterSlaveSwiched, IHssEthernetConfigData hssEthConfigData)
        {
            bool ok = true;
            var objReflector = isMasterSlaveSwiched ? (CODUSiteReflection2000)Link.SlaveSiteReflector : (CODUSiteReflection2000)Link.MasterSiteReflector;

            if (isMasterSlaveSwiched || hssEthConfigData.HssDesiredSyncProto != Link.MasterSiteReflector.HSSState.DesiredSyncProto)
            {
                objReflector.SetHssEthernetDesiredProtocol(hssEthConfigData.HssDesiredSyncProto);
                ok &= objReflector.setObjData();
            }

            if (hssEthConfigData.IsHssEthConfigEnabled)
            {
                if (isMasterSlaveSwiched || !hssEthConfigData.DomainName.Equals(Link.MasterSiteReflector.HSSState.HssDomainId))
                {
                    // A domain name equal to GlobalResource.Default is never written.
                    if (hssEthConfigData.DomainName != GlobalResource.Default)
                    {
                        objReflector.SetHssEthernetDomainId(hssEthConfigData.DomainName);
                        ok &= objReflector.setObjData();
                    }
                }

                // On a switch, the VLAN is always written, either as the id and priority or as
                // VlanDisabledValue.
                if (isMasterSlaveSwiched)
                {
                    if (hssEthConfigData.IsVlanEnabled)
                    {
                        objReflector.SetHssEthernetVlan(hssEthConfigData.VlanId, hssEthConfigData.VlanPriority);
                        ok &= objReflector.setObjData();
                    }
                    else
                    {
                        objReflector.SetHssEthernetVlan(hssEthConfigData.VlanDisabledValue);
                        ok &= objReflector.setObjData();
                    }
                }
                else if (!hssEthConfigData.IsVlanEnabled && Link.MasterSiteReflector.HSSState.HssVlanId > 2)
                {
                    // VLAN is cleared only when the master's current id is above 2. For example,
                    // id 5 with VLAN unchecked writes VlanDisabledValue, while id 2 writes
                    // nothing.
                    objReflector.SetHssEthernetVlan(hssEthConfigData.VlanDisabledValue);
                    ok &= objReflector.setObjData();
                }
                else if (hssEthConfigData.IsVlanEnabled)
                {
                    // The comparison is made on strings. A VlanId of "10" against an HssVlanId of
                    // 10 matches, so a write happens only if the priority string differs.
                    if (!hssEthConfigData.VlanId.Equals(Link.MasterSiteReflector.HSSState.HssVlanId.ToString()) || !hssEthConfigData.VlanPriority.Equals(Link.MasterSiteReflector.HSSState.HssVlanPriority.ToString()))
                    {
                        objReflector.SetHssEthernetVlan(hssEthConfigData.VlanId, hssEthConfigData.VlanPriority);
                        ok &= objReflector.setObjData();
                    }
                }
            }

            if (ok)
            {
                // The stored baseline is refreshed only when every write succeeded, so a failure
                // leaves the data seen as changed.
                hssEthConfigData.UpdateInitialData();
            }

            return ok;
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Unsubscribing stops the reflector from calling back into a disposed panel.
                RemoveInternalHandlers();
            }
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
            this.hsmDeviceStatus = new BraveRo.Forms.HSS.HsmDeviceStatus();
            this.hsctDeviceStatus = new BraveRo.Forms.HSS.HsctDeviceStatus();
            this.pnlHSSStatus.SuspendLayout();
            this.pnlHSSStates.SuspendLayout();
            this.grpHSSStates.SuspendLayout();
            this.pnlBase.SuspendLayout();
            this.SuspendLayout();
            //
            // pnlHSSStatus
            //
            this.pnlHSSStatus.Controls.Add(this.hsmDeviceStatus);
            this.pnlHSSStatus.Controls.Add(this.hsctDeviceStatus);
            this.pnlHSSStatus.Size = new System.Drawing.Size(456, 155);
            this.pnlHSSStatus.Controls.SetChildIndex(this.hsctDeviceStatus, 0);
            this.pnlHSSStatus.Controls.SetChildIndex(this.hsmDeviceStatus, 0);
            this.pnlHSSStatus.Controls.SetChildIndex(this.grpHSSCurrentStatus, 0);
            //
            // pnlHSSStates
            //
            this.pnlHSSStates.Location = new System.Drawing.Point(0, 155);
            this.pnlHSSStates.Size = new System.Drawing.Size(456, 95);
            //
            // lblHSSLinkStatus
            //
            this.lblHSSLinkStatus.Location = new System.Drawing.Point(122, 48);
            //
            // pbHSSLinkStatus
            //
            this.pbHSSLinkStatus.Location = new System.Drawing.Point(122, 32);
            //
            // grpHSSStates
            // 
            this.grpHSSStates.Location = new System.Drawing.Point(8, 3);
            this.grpHSSStates.Size = new System.Drawing.Size(440, 72);
            this.grpHSSStates.TabIndex = 110;
            // 
            // btnConfigHSS
            // 
            this.btnConfigHSS.Location = new System.Drawing.Point(190, 38);
            // 
            // lblHSSManualConfigTitle
            // 
            this.lblHSSManualConfigTitle.Location = new System.Drawing.Point(8, 43);
            // 
            // chkHSSEnabled
            //
            this.chkHSSEnabled.Location = new System.Drawing.Point(8, 16);
            //
            // grpHSSCurrentStatus
            //
            this.grpHSSCurrentStatus.Location = new System.Drawing.Point(8, 3);
            this.grpHSSCurrentStatus.Size = new System.Drawing.Size(440, 115);
            //
            // pnlBase
            //
            this.pnlBase.Size = new System.Drawing.Size(456, 240);
            // 
            // hsmDeviceStatus
            // 
            this.hsmDeviceStatus.Location = new System.Drawing.Point(8, 122);
            this.hsmDeviceStatus.Name = "hsmDeviceStatus";
            this.hsmDeviceStatus.Size = new System.Drawing.Size(440, 28);
            this.hsmDeviceStatus.TabIndex = 0;
            // 
            // hsctDeviceStatus
            // 
            this.hsctDeviceStatus.Location = new System.Drawing.Point(8, 120);
            this.hsctDeviceStatus.Name = "hsctDeviceStatus";
            this.hsctDeviceStatus.Size = new System.Drawing.Size(440, 27);
            this.hsctDeviceStatus.TabIndex = 8;
            // 
            // CPagePanelHssEthernet
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Name = "CPagePanelHssEthernet";
            this.Size = new System.Drawing.Size(456, 240);
            this.pnlHSSStatus.ResumeLayout(false);
            this.pnlHSSStates.ResumeLayout(false);
            this.grpHSSStates.ResumeLayout(false);
            this.grpHSSStates.PerformLayout();
            this.pnlBase.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
