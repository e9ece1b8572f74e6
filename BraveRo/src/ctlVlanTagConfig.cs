/*
 * Shows and edits VLAN tagging settings for up to three ports (LAN1, LAN2, SFP), plus a provider
 * VLAN ID and priority, and passes confirmed changes back through the site object. Setting
 * SiteReflector runs InitView, which decides which ports exist and removes the table rows of the
 * missing ones. UpdateInternalData then hands in an IVLANTaggingData; UpdateVLANTaggingParams
 * binds it to the controls, attaches the mode combo handlers and replays each handler once. The
 * mode handlers push the chosen index into the data context and enable, rebind or blank the
 * dependent boxes. IsErrorOnPage runs the validation chain, and SetDirtyAttrebutes asks for
 * confirmation and then writes the dirty groups in a fixed order. SiteReflector must be set before
 * data arrives, because the port support flags stay false until InitView runs.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxMVCInterfaces;

namespace BraveRo
{
    public partial class ctlVlanTagConfig : UserControlEx, IVlanPresentor
    {
        /// <summary>
        /// Pixel height taken off m_tablePanel for each port row InitView removes. For example,
        /// with two rows removed the table shrinks by 240.
        /// </summary>
        private const int ROW_SIZE = 120;

        /// <summary>
        /// The data being edited. It is null until UpdateVLANTaggingParams assigns it. The combo
        /// handlers, HandleProviderDataEnabled, IsGbeLimitCorrect and the validation checks all
        /// read it, so none of them may run before a load.
        /// </summary>
        IVLANTaggingData m_dataContext;
        /// <summary>
        /// Site object received through SiteReflector. InitView reads the port counts from it, and
        /// IsVlanDirty and SetDataRequested read the dirty flags of its VLANTaggingObj and call its
        /// setters.
        /// </summary>
        CODUSiteReflection2000 _site;

        /// <summary>
        /// Support flags are set only in InitView. Binding, validation, error clearing and event
        /// hookup are all skipped for a port whose flag is false.
        /// </summary>
        bool m_LAN1Supported;
        bool m_LAN2Supported;
        bool m_SFPSupported;
        /// <summary>
        /// When true, SetDataRequested asks the VLANManagementConfigured question instead of either
        /// of its other two confirmation prompts.
        /// </summary>
        bool m_IsSiteVlanIDDefined;
        /// <summary>
        /// Read only at the end of UpdateVLANTaggingParams, where true locks the controls after the
        /// data is loaded. A change made through ReadOnlyMode therefore takes effect on the next
        /// load.
        /// </summary>
        bool m_isReadOnlyMode;

        /// <summary>
        /// Runtime constructor: it builds the designer controls, stores the two flags, and then
        /// applies the culture to the finished control.
        /// </summary>
        public ctlVlanTagConfig(bool p_IsSiteVlanIDDefined, bool p_isReadOnlyMode)
        {
            InitializeComponent();
            m_IsSiteVlanIDDefined = p_IsSiteVlanIDDefined;
            m_isReadOnlyMode = p_isReadOnlyMode;
            UIMethods.ApplyCultureToForm(this);
        }

        /// <summary>
        /// Parameterless form used by the designer. It assumes a site VLAN ID is defined, so
        /// SetDataRequested would show the management prompt, and it allows editing.
        /// </summary>
        public ctlVlanTagConfig()
        {
            // DesignTime use only
            InitializeComponent();
            m_IsSiteVlanIDDefined = true;
            m_isReadOnlyMode = false;
            UIMethods.ApplyCultureToForm(this);
        }

        #region Events
        /// <summary>
        /// LAN1 ingress handler: index 1 (the tagged mode, per the check in IsPortParamsValid)
        /// enables the ID and priority boxes and their labels; any other index disables them. The
        /// combo's SelectedIndex binding is one-way (DataSourceUpdateMode.Never in
        /// UpdatePortParams), so the assignment into IngressMode.DataValueInt is the only path that
        /// carries a user's choice back into the model.
        /// </summary>
        private void cbIngressLAN1_SelectedIndexChanged(object sender, EventArgs e)
        {
            Boolean isEnabled = cbIngressLAN1.SelectedIndex == 1;
            m_IngressVLANIdLAN1.Enabled = isEnabled;
            m_IngressVLANPriorityLAN1.Enabled = isEnabled;
            lblVLANIdLAN1.Enabled = isEnabled;
            lblVLANPriorityLAN1.Enabled = isEnabled;

            // test whether mode param was changed
            m_dataContext.LAN1.IngressMode.DataValueInt = cbIngressLAN1.SelectedIndex;

            // set value
            if (isEnabled)
            {
                // The boxes are refilled from the model's VlanID and VLANPriority because an
                // earlier non-tagged choice may have blanked them.
                m_IngressVLANIdLAN1.Text = m_dataContext.LAN1.VlanID;
                m_IngressVLANPriorityLAN1.Text = m_dataContext.LAN1.VLANPriority;
            }
            else
            {
                // Non-tagged modes show empty boxes. IsPortParamsValid checks the ID and priority
                // only for index 1, so these empty fields are not reported.
                m_IngressVLANIdLAN1.Text = string.Empty;
                m_IngressVLANPriorityLAN1.Text = string.Empty;
            }
        }

        /// <summary>
        /// Same steps as the LAN1 ingress handler, applied to LAN2's controls and the model's LAN2
        /// port.
        /// </summary>
        private void cbIngressLAN2_SelectedIndexChanged(object sender, EventArgs e)
        {
            Boolean isEnabled = cbIngressLAN2.SelectedIndex == 1;
            m_IngressVLANIdLAN2.Enabled = isEnabled;
            m_IngressVLANPriorityLAN2.Enabled = isEnabled;
            lblVLANIdLAN2.Enabled = isEnabled;
            lblVLANPriorityLAN2.Enabled = isEnabled;

            // test whether mode param was changed
            m_dataContext.LAN2.IngressMode.DataValueInt = cbIngressLAN2.SelectedIndex;

            // set value
            if (isEnabled)
            {
                m_IngressVLANIdLAN2.Text = m_dataContext.LAN2.VlanID;
                m_IngressVLANPriorityLAN2.Text = m_dataContext.LAN2.VLANPriority;
            }
            else
            {
                m_IngressVLANIdLAN2.Text = string.Empty;
                m_IngressVLANPriorityLAN2.Text = string.Empty;
            }
        }

        /// <summary>
        /// Same steps as the LAN1 ingress handler, applied to the SFP controls and the model's SFP
        /// port.
        /// </summary>
        private void cbIngressSFP_SelectedIndexChanged(object sender, EventArgs e)
        {
            Boolean isEnabled = cbIngressSFP.SelectedIndex == 1;
            m_IngressVLANIdSFP.Enabled = isEnabled;
            m_IngressVLANPrioritySFP.Enabled = isEnabled;
            lblVLANIdSFP.Enabled = isEnabled;
            lblVLANPrioritySFP.Enabled = isEnabled;

            // test whether mode param was changed
            m_dataContext.SFP.IngressMode.DataValueInt = cbIngressSFP.SelectedIndex;

            // set value
            if (isEnabled)
            {
                m_IngressVLANIdSFP.Text = m_dataContext.SFP.VlanID;
                m_IngressVLANPrioritySFP.Text = m_dataContext.SFP.VLANPriority;
            }
            else
            {
                m_IngressVLANIdSFP.Text = string.Empty;
                m_IngressVLANPrioritySFP.Text = string.Empty;
            }
        }

        /// <summary>
        /// LAN1 egress handler. It first writes the index into EgressMode, since the combo binding
        /// is one-way. Index 2 (untag selected) binds the eight VID boxes to UntaggedVID1..8, and
        /// index 5 (untag filtered) binds them to FilteredVID1..8. Any other index disables and
        /// empties the boxes. The handler ends by re-evaluating the provider fields, because
        /// indexes 3 and 4 switch provider mode on.
        /// </summary>
        private void cbEgressLAN1_SelectedIndexChanged(object sender, EventArgs e)
        {
            // test whether mode param was changed
            m_dataContext.LAN1.EgressMode.DataValueInt = cbEgressLAN1.SelectedIndex;

            // init all
            Boolean isEnabled = false;

            // untag selected VLANs
            if (cbEgressLAN1.SelectedIndex == 2)
            {
                isEnabled = true;
                // Clearing must come first: WinForms throws ArgumentException when a second
                // binding is added for the same property. These boxes may still hold bindings from
                // the other untag mode or from an earlier visit to this mode.
                m_EgressVID1LAN1.DataBindings.Clear();
                m_EgressVID2LAN1.DataBindings.Clear();
                m_EgressVID3LAN1.DataBindings.Clear();
                m_EgressVID4LAN1.DataBindings.Clear();
                m_EgressVID5LAN1.DataBindings.Clear();
                m_EgressVID6LAN1.DataBindings.Clear();
                m_EgressVID7LAN1.DataBindings.Clear();
                m_EgressVID8LAN1.DataBindings.Clear();

                // Binding Text to the port's untagged list lets edits in the boxes flow into the
                // model.
                m_EgressVID1LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID1");
                m_EgressVID2LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID2");
                m_EgressVID3LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID3");
                m_EgressVID4LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID4");
                m_EgressVID5LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID5");
                m_EgressVID6LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID6");
                m_EgressVID7LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID7");
                m_EgressVID8LAN1.DataBindings.Add("Text", m_dataContext.LAN1, "UntaggedVID8");

                // Text is also assigned directly, so the boxes show the model values at once, even
                // after a non-untag mode has emptied them.
                m_EgressVID1LAN1.Text = m_dataContext.LAN1.UntaggedVID1;
                m_EgressVID2LAN1.Text = m_dataContext.LAN1.UntaggedVID2;
                m_EgressVID3LAN1.Text = m_dataContext.LAN1.UntaggedVID3;
                m_EgressVID4LAN1.Text = m_dataContext.LAN1.UntaggedVID4;
                m_EgressVID5LAN1.Text = m_dataContext.LAN1.UntaggedVID5;
                m_EgressVID6LAN1.Text = m_dataContext.LAN1.UntaggedVID6;
                m_EgressVID7LAN1.Text = m_dataContext.LAN1.UntaggedVID7;
                m_EgressVID8LAN1.Text = m_dataContext.LAN1.UntaggedVID8;
            }

            // untag filtered VLANs
            if (cbEgressLAN1.SelectedIndex == 5)
            {
                // Same rebinding as for index 2, but against the filtered list, which is read
                // through the port's IInterfacePortWithFiltering view.
                isEnabled = true;
                m_EgressVID1LAN1.DataBindings.Clear();
                m_EgressVID2LAN1.DataBindings.Clear();
                m_EgressVID3LAN1.DataBindings.Clear();
                m_EgressVID4LAN1.DataBindings.Clear();
                m_EgressVID5LAN1.DataBindings.Clear();
                m_EgressVID6LAN1.DataBindings.Clear();
                m_EgressVID7LAN1.DataBindings.Clear();
                m_EgressVID8LAN1.DataBindings.Clear();

                // bind is faciliated here so the dataContext wont be recreated in the middle of editing the field
                IInterfacePortWithFiltering filterData = m_dataContext.LAN1 as IInterfacePortWithFiltering;
                // Each box binds to the same-numbered filtered slot: box 1 to FilteredVID1, up to
                // box 8 to FilteredVID8.
                m_EgressVID1LAN1.DataBindings.Add("Text", filterData, "FilteredVID1");
                m_EgressVID2LAN1.DataBindings.Add("Text", filterData, "FilteredVID2");
                m_EgressVID3LAN1.DataBindings.Add("Text", filterData, "FilteredVID3");
                m_EgressVID4LAN1.DataBindings.Add("Text", filterData, "FilteredVID4");
                m_EgressVID5LAN1.DataBindings.Add("Text", filterData, "FilteredVID5");
                m_EgressVID6LAN1.DataBindings.Add("Text", filterData, "FilteredVID6");
                m_EgressVID7LAN1.DataBindings.Add("Text", filterData, "FilteredVID7");
                m_EgressVID8LAN1.DataBindings.Add("Text", filterData, "FilteredVID8");

                // As in the untagged branch, the texts are pushed directly so the current filtered
                // values appear immediately.
                m_EgressVID1LAN1.Text = filterData.FilteredVID1;
                m_EgressVID2LAN1.Text = filterData.FilteredVID2;
                m_EgressVID3LAN1.Text = filterData.FilteredVID3;
                m_EgressVID4LAN1.Text = filterData.FilteredVID4;
                m_EgressVID5LAN1.Text = filterData.FilteredVID5;
                m_EgressVID6LAN1.Text = filterData.FilteredVID6;
                m_EgressVID7LAN1.Text = filterData.FilteredVID7;
                m_EgressVID8LAN1.Text = filterData.FilteredVID8;
            }

            // set value
            m_EgressVID1LAN1.Enabled = isEnabled;
            // All eight boxes and the label take the single flag, so indexes 0, 1, 3 and 4 leave
            // the whole VID area disabled.
            m_EgressVID2LAN1.Enabled = isEnabled;
            m_EgressVID3LAN1.Enabled = isEnabled;
            m_EgressVID4LAN1.Enabled = isEnabled;
            m_EgressVID5LAN1.Enabled = isEnabled;
            m_EgressVID6LAN1.Enabled = isEnabled;
            m_EgressVID7LAN1.Enabled = isEnabled;
            m_EgressVID8LAN1.Enabled = isEnabled;
            lblVIDsEgressLAN1.Enabled = isEnabled;

            // For non-untag modes the boxes are shown empty. IsPortParamsValid inspects VIDs only
            // for indexes 2 and 5, so these empty fields are not reported.
            if (!isEnabled)
            {
                m_EgressVID1LAN1.Text = string.Empty;
                m_EgressVID2LAN1.Text = string.Empty;
                m_EgressVID3LAN1.Text = string.Empty;
                m_EgressVID4LAN1.Text = string.Empty;
                m_EgressVID5LAN1.Text = string.Empty;
                m_EgressVID6LAN1.Text = string.Empty;
                m_EgressVID7LAN1.Text = string.Empty;
                m_EgressVID8LAN1.Text = string.Empty;
            }

            // Provider fields depend on all three egress combos together, so every egress change
            // on any port re-evaluates them.
            HandleProviderDataEnabled();
        }

        /// <summary>
        /// Same steps as the LAN1 egress handler, applied to LAN2's eight VID boxes, label and
        /// model port.
        /// </summary>
        private void cbEgressLAN2_SelectedIndexChanged(object sender, EventArgs e)
        {
            // test whether mode param was changed
            m_dataContext.LAN2.EgressMode.DataValueInt = cbEgressLAN2.SelectedIndex;

            // init all
            Boolean isEnabled = false;

            // untag selected VLANs
            if (cbEgressLAN2.SelectedIndex == 2)
            {
                isEnabled = true;
                m_EgressVID1LAN2.DataBindings.Clear();
                m_EgressVID2LAN2.DataBindings.Clear();
                m_EgressVID3LAN2.DataBindings.Clear();
                m_EgressVID4LAN2.DataBindings.Clear();
                m_EgressVID5LAN2.DataBindings.Clear();
                m_EgressVID6LAN2.DataBindings.Clear();
                m_EgressVID7LAN2.DataBindings.Clear();
                m_EgressVID8LAN2.DataBindings.Clear();

                m_EgressVID1LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID1");
                m_EgressVID2LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID2");
                m_EgressVID3LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID3");
                m_EgressVID4LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID4");
                m_EgressVID5LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID5");
                m_EgressVID6LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID6");
                m_EgressVID7LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID7");
                m_EgressVID8LAN2.DataBindings.Add("Text", m_dataContext.LAN2, "UntaggedVID8");

                m_EgressVID1LAN2.Text = m_dataContext.LAN2.UntaggedVID1;
                m_EgressVID2LAN2.Text = m_dataContext.LAN2.UntaggedVID2;
                m_EgressVID3LAN2.Text = m_dataContext.LAN2.UntaggedVID3;
                m_EgressVID4LAN2.Text = m_dataContext.LAN2.UntaggedVID4;
                m_EgressVID5LAN2.Text = m_dataContext.LAN2.UntaggedVID5;
                m_EgressVID6LAN2.Text = m_dataContext.LAN2.UntaggedVID6;
                m_EgressVID7LAN2.Text = m_dataContext.LAN2.UntaggedVID7;
                m_EgressVID8LAN2.Text = m_dataContext.LAN2.UntaggedVID8;
            }

            // untag filtered VLANs
            if (cbEgressLAN2.SelectedIndex == 5)
            {
                isEnabled = true;
                m_EgressVID1LAN2.DataBindings.Clear();
                m_EgressVID2LAN2.DataBindings.Clear();
                m_EgressVID3LAN2.DataBindings.Clear();
                m_EgressVID4LAN2.DataBindings.Clear();
                m_EgressVID5LAN2.DataBindings.Clear();
                m_EgressVID6LAN2.DataBindings.Clear();
                m_EgressVID7LAN2.DataBindings.Clear();
                m_EgressVID8LAN2.DataBindings.Clear();

                // bind is faciliated here so the dataConxt wont be recreated in the middle of editing the field
                IInterfacePortWithFiltering filterData = m_dataContext.LAN2 as IInterfacePortWithFiltering;
                m_EgressVID1LAN2.DataBindings.Add("Text", filterData, "FilteredVID1");
                m_EgressVID2LAN2.DataBindings.Add("Text", filterData, "FilteredVID2");
                m_EgressVID3LAN2.DataBindings.Add("Text", filterData, "FilteredVID3");
                m_EgressVID4LAN2.DataBindings.Add("Text", filterData, "FilteredVID4");
                m_EgressVID5LAN2.DataBindings.Add("Text", filterData, "FilteredVID5");
                m_EgressVID6LAN2.DataBindings.Add("Text", filterData, "FilteredVID6");
                m_EgressVID7LAN2.DataBindings.Add("Text", filterData, "FilteredVID7");
                m_EgressVID8LAN2.DataBindings.Add("Text", filterData, "FilteredVID8");

                m_EgressVID1LAN2.Text = filterData.FilteredVID1;
                m_EgressVID2LAN2.Text = filterData.FilteredVID2;
                m_EgressVID3LAN2.Text = filterData.FilteredVID3;
                m_EgressVID4LAN2.Text = filterData.FilteredVID4;
                m_EgressVID5LAN2.Text = filterData.FilteredVID5;
                m_EgressVID6LAN2.Text = filterData.FilteredVID6;
                m_EgressVID7LAN2.Text = filterData.FilteredVID7;
                m_EgressVID8LAN2.Text = filterData.FilteredVID8;
            }

            // set value
            m_EgressVID1LAN2.Enabled = isEnabled;
            m_EgressVID2LAN2.Enabled = isEnabled;
            m_EgressVID3LAN2.Enabled = isEnabled;
            m_EgressVID4LAN2.Enabled = isEnabled;
            m_EgressVID5LAN2.Enabled = isEnabled;
            m_EgressVID6LAN2.Enabled = isEnabled;
            m_EgressVID7LAN2.Enabled = isEnabled;
            m_EgressVID8LAN2.Enabled = isEnabled;
            lblVIDsEgressLAN2.Enabled = isEnabled;

            if (!isEnabled)
            {
                m_EgressVID1LAN2.Text = string.Empty;
                m_EgressVID2LAN2.Text = string.Empty;
                m_EgressVID3LAN2.Text = string.Empty;
                m_EgressVID4LAN2.Text = string.Empty;
                m_EgressVID5LAN2.Text = string.Empty;
                m_EgressVID6LAN2.Text = string.Empty;
                m_EgressVID7LAN2.Text = string.Empty;
                m_EgressVID8LAN2.Text = string.Empty;
            }

            HandleProviderDataEnabled();
        }

        /// <summary>
        /// Same steps as the LAN1 egress handler, applied to the SFP VID boxes, label and model
        /// port.
        /// </summary>
        private void cbEgressSFP_SelectedIndexChanged(object sender, EventArgs e)
        {
            // test whether mode param was changed
            m_dataContext.SFP.EgressMode.DataValueInt = cbEgressSFP.SelectedIndex;

            // init all
            Boolean isEnabled = false;

            // untag selected VLANs
            if (cbEgressSFP.SelectedIndex == 2)
            {
                isEnabled = true;
                m_EgressVID1SFP.DataBindings.Clear();
                m_EgressVID2SFP.DataBindings.Clear();
                m_EgressVID3SFP.DataBindings.Clear();
                m_EgressVID4SFP.DataBindings.Clear();
                m_EgressVID5SFP.DataBindings.Clear();
                m_EgressVID6SFP.DataBindings.Clear();
                m_EgressVID7SFP.DataBindings.Clear();
                m_EgressVID8SFP.DataBindings.Clear();

                m_EgressVID1SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID1");
                m_EgressVID2SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID2");
                m_EgressVID3SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID3");
                m_EgressVID4SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID4");
                m_EgressVID5SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID5");
                m_EgressVID6SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID6");
                m_EgressVID7SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID7");
                m_EgressVID8SFP.DataBindings.Add("Text", m_dataContext.SFP, "UntaggedVID8");

                m_EgressVID1SFP.Text = m_dataContext.SFP.UntaggedVID1;
                m_EgressVID2SFP.Text = m_dataContext.SFP.UntaggedVID2;
                m_EgressVID3SFP.Text = m_dataContext.SFP.UntaggedVID3;
                m_EgressVID4SFP.Text = m_dataContext.SFP.UntaggedVID4;
                m_EgressVID5SFP.Text = m_dataContext.SFP.UntaggedVID5;
                m_EgressVID6SFP.Text = m_dataContext.SFP.UntaggedVID6;
                m_EgressVID7SFP.Text = m_dataContext.SFP.UntaggedVID7;
                m_EgressVID8SFP.Text = m_dataContext.SFP.UntaggedVID8;
            }

            // untag filtered VLANs
            if (cbEgressSFP.SelectedIndex == 5)
            {
                isEnabled = true;
                m_EgressVID1SFP.DataBindings.Clear();
                m_EgressVID2SFP.DataBindings.Clear();
                m_EgressVID3SFP.DataBindings.Clear();
                m_EgressVID4SFP.DataBindings.Clear();
                m_EgressVID5SFP.DataBindings.Clear();
                m_EgressVID6SFP.DataBindings.Clear();
                m_EgressVID7SFP.DataBindings.Clear();
                m_EgressVID8SFP.DataBindings.Clear();

                // bind is faciliated here so the dataConxt wont be recreated in the middle of editing the field
                IInterfacePortWithFiltering filterData = m_dataContext.SFP as IInterfacePortWithFiltering;
                m_EgressVID1SFP.DataBindings.Add("Text", filterData, "FilteredVID1");
                m_EgressVID2SFP.DataBindings.Add("Text", filterData, "FilteredVID2");
                m_EgressVID3SFP.DataBindings.Add("Text", filterData, "FilteredVID3");
                m_EgressVID4SFP.DataBindings.Add("Text", filterData, "FilteredVID4");
                m_EgressVID5SFP.DataBindings.Add("Text", filterData, "FilteredVID5");
                m_EgressVID6SFP.DataBindings.Add("Text", filterData, "FilteredVID6");
                m_EgressVID7SFP.DataBindings.Add("Text", filterData, "FilteredVID7");
                m_EgressVID8SFP.DataBindings.Add("Text", filterData, "FilteredVID8");

                m_EgressVID1SFP.Text = filterData.FilteredVID1;
                m_EgressVID2SFP.Text = filterData.FilteredVID2;
                m_EgressVID3SFP.Text = filterData.FilteredVID3;
                m_EgressVID4SFP.Text = filterData.FilteredVID4;
                m_EgressVID5SFP.Text = filterData.FilteredVID5;
                m_EgressVID6SFP.Text = filterData.FilteredVID6;
                m_EgressVID7SFP.Text = filterData.FilteredVID7;
                m_EgressVID8SFP.Text = filterData.FilteredVID8;
            }

            // set value
            m_EgressVID1SFP.Enabled = isEnabled;
            m_EgressVID2SFP.Enabled = isEnabled;
            m_EgressVID3SFP.Enabled = isEnabled;
            m_EgressVID4SFP.Enabled = isEnabled;
            m_EgressVID5SFP.Enabled = isEnabled;
            m_EgressVID6SFP.Enabled = isEnabled;
            m_EgressVID7SFP.Enabled = isEnabled;
            m_EgressVID8SFP.Enabled = isEnabled;
            lblVIDsEgressSFP.Enabled = isEnabled;

            if (!isEnabled)
            {
                m_EgressVID1SFP.Text = string.Empty;
                m_EgressVID2SFP.Text = string.Empty;
                m_EgressVID3SFP.Text = string.Empty;
                m_EgressVID4SFP.Text = string.Empty;
                m_EgressVID5SFP.Text = string.Empty;
                m_EgressVID6SFP.Text = string.Empty;
                m_EgressVID7SFP.Text = string.Empty;
                m_EgressVID8SFP.Text = string.Empty;
            }

            HandleProviderDataEnabled();
        }

        /// <summary>
        /// Shared by every VLAN ID box, including the provider ID. As the user types, it clamps the
        /// value into 1..4094. Empty text is left alone so a field can be cleared. For example,
        /// "5000" becomes "4094" and "0" becomes "1".
        /// </summary>
        private void VLANId_ValueChanged(object sender, EventArgs e)
        {
            NumericalTextBox txtBox = sender as NumericalTextBox;

            if (!txtBox.Text.Equals(string.Empty) && Convert.ToInt32(txtBox.Text) > 4094)
                txtBox.Text = 4094.ToString();

            if (!txtBox.Text.Equals(string.Empty) && Convert.ToInt32(txtBox.Text) < 1)
                txtBox.Text = 1.ToString();
        }

        /// <summary>
        /// Shared by every priority box, including the provider priority. It caps values at 6 and
        /// has no lower clamp. With MaxLength 1 the typed range is 0..9, so 7, 8 and 9 each become
        /// 6.
        /// </summary>
        private void VLANPriority_ValueChanged(object sender, EventArgs e)
        {
            NumericalTextBox txtBox = sender as NumericalTextBox;

            if (!txtBox.Text.Equals(string.Empty) && Convert.ToInt32(txtBox.Text) > 6)
                txtBox.Text = 6.ToString();
        }

        /// <summary>
        /// True means validation found an error. IsDataValid returns true on its first failed check
        /// and false only when every check passes.
        /// </summary>
        public bool IsErrorOnPage
        {
            get
            {
                return IsDataValid();
            }
        }

        #endregion

        #region IVlanPresentor Members
        /// <summary>
        /// Set by the caller and read only in IsDataValid. When provider mode is selected and this
        /// is false, the provider ID field is marked with an error.
        /// </summary>
        public bool ProviderAvailable { private get; set; }

        /// <summary>
        /// Only stores the flag; it is applied at the end of the next UpdateVLANTaggingParams.
        /// </summary>
        public bool ReadOnlyMode { set { m_isReadOnlyMode = value; } }

        /// <summary>
        /// Storing the site also runs InitView, which sets the port support flags and hides
        /// unsupported rows. This must happen before UpdateInternalData, or no port is populated.
        /// </summary>
        public CODUSiteReflection2000 SiteReflector
        {
            set
            {
                _site = value;
                InitView();
            }
        }

        /// <summary>
        /// Delegates to SetDataRequested. The result is false when the user declines the prompt;
        /// otherwise it is whatever the site's device write returns.
        /// </summary>
        public bool SetDirtyAttrebutes()
        {
            return SetDataRequested();
        }

        /// <summary>
        /// Ignores anything that is not an IVLANTaggingData, null included. Because of this, the
        /// failure message in UpdateVLANTaggingParams is not reached through this path.
        /// </summary>
        public void UpdateInternalData(object data)
        {
            IVLANTaggingData vlanTaggingData = data as IVLANTaggingData;
            if (vlanTaggingData == null)
                return;
            else

                this.UpdateVLANTaggingParams(vlanTaggingData);
        }

        /// <summary>
        /// Loads a data object into the view. It may be called from a non-UI thread.
        /// </summary>
        private void UpdateVLANTaggingParams(IVLANTaggingData p_VLANTaggingObj)
        {
            try
            {
                // Off the UI thread, the call is re-queued with BeginInvoke and this call returns
                // at once. The view is filled later, asynchronously, with the same object.
                if (InvokeRequired)
                {
                    BeginInvoke(new Action<IVLANTaggingData>(UpdateVLANTaggingParams), p_VLANTaggingObj);
                    return;
                }

                // A null object shows the get-failed message and leaves the previous bindings
                // untouched.
                if (p_VLANTaggingObj == null)
                {
                    // operation failed, dont populate the form
                    MessageBox.Show(GlobalResource.VLANGetOperationFailed, this.Text, MessageBoxButtons.OK,
                                            MessageBoxIcon.Error);
                    return;
                }

                // Stored first, so that HandleProviderDataEnabled and the handler replays further
                // down can read it.
                m_dataContext = p_VLANTaggingObj;

                // update LAN1: int returned from device begins 0 not 1
                UpdatePortParams(m_LAN1Supported, cbIngressLAN1, cbEgressLAN1, pnLAN1Egress,
                                 m_IngressVLANIdLAN1, m_IngressVLANPriorityLAN1, m_dataContext.LAN1);

                // update LAN2: int returned from device begins 0 not 1
                UpdatePortParams(m_LAN2Supported, cbIngressLAN2, cbEgressLAN2, pnLAN2Egress,
                                m_IngressVLANIdLAN2, m_IngressVLANPriorityLAN2, m_dataContext.LAN2);

                // update SFP: int returned from device begins 0 not 1
                UpdatePortParams(m_SFPSupported, cbIngressSFP, cbEgressSFP, pnSFPEgress,
                                m_IngressVLANIdSFP, m_IngressVLANPrioritySFP, m_dataContext.SFP);

                // upadte Provided VlanId
                m_providerId.DataBindings.Clear();
                // The provider boxes are bound to the WAN part of the data. Their bindings are
                // cleared first because this runs on every load and a duplicate Text binding would
                // throw.
                m_providerPriority.DataBindings.Clear();
                m_providerId.DataBindings.Add("Text", m_dataContext.WAN, "VlanID");
                m_providerPriority.DataBindings.Add("Text", m_dataContext.WAN, "VLANPriority");

                // Must follow UpdatePortParams, because it decides from the egress combos that
                // UpdatePortParams has just bound.
                HandleProviderDataEnabled();

                // update tooltips
                toolTip1.SetToolTip(m_providerId, GlobalConsts.IduVlanIdRangeText);
                toolTip1.SetToolTip(m_providerPriority, GlobalConsts.IduVlanPriorityRangeText);

                // Once the data is bound, the control is enabled and the default cursor is
                // restored.
                this.Enabled = true;
                Cursor = Cursors.Default;

                // Handlers are attached only after the combos have their data sources and
                // bindings. Filling the combos above therefore does not write indexes back into
                // the model or rebind the VID boxes halfway through setup.
                this.AddEvents();

                // Each supported port's handlers are then run once by hand, so enable states, VID
                // bindings and texts match the loaded modes. The handlers ignore the sender and
                // event arguments.
                if (m_LAN1Supported)
                {
                    cbIngressLAN1_SelectedIndexChanged(cbIngressLAN1, null);
                    cbEgressLAN1_SelectedIndexChanged(cbEgressLAN1, null);
                }
                if (m_LAN2Supported)
                {
                    cbIngressLAN2_SelectedIndexChanged(cbIngressLAN2, null);
                    cbEgressLAN2_SelectedIndexChanged(cbEgressLAN2, null);
                }
                if (m_SFPSupported)
                {
                    cbIngressSFP_SelectedIndexChanged(cbIngressSFP, null);
                    cbEgressSFP_SelectedIndexChanged(cbEgressSFP, null);
                }

                // Locking comes last, after the replays have set the texts, so UpdateInitialValue
                // records the loaded values.
                if (m_isReadOnlyMode)
                {
                    ApplyReadOnlyMode();
                }
            }
            catch (Exception ex)
            {
                // Exceptions are logged and swallowed, which can leave the view only partly
                // filled.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion

        /// <summary>
        /// Reports whether anything in the site's VLAN data needs writing; it is false whenever
        /// Link.LinkManager is null. VID lists count only when the port's egress mode uses them.
        /// For example, edited LAN1 untagged VIDs do not make the page dirty while LAN1 is in
        /// filtered mode. This is the same pairing SetDataRequested uses.
        /// </summary>
        public Boolean IsVlanDirty(Boolean isSetRequired = false)
        {
            if (Link.LinkManager == null)
                return false;

            if (_site.VLANTaggingObj.IsEgressModesDirty ||
                _site.VLANTaggingObj.IsIngressModesDirty ||
                _site.VLANTaggingObj.IsPortDefVIDDirty ||
                (_site.VLANTaggingObj.IsLAN1VIDsDirty && _site.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Untagged) ||
                (_site.VLANTaggingObj.IsLAN2VIDsDirty && _site.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Untagged) ||
                (_site.VLANTaggingObj.IsSFPVIDsDirty && _site.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Untagged) ||
                (_site.VLANTaggingObj.IsLAN1FilteredVIDsDirty && _site.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Filtered) ||
                (_site.VLANTaggingObj.IsLAN2FilteredVIDsDirty && _site.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Filtered) ||
                (_site.VLANTaggingObj.IsSFPFilteredVIDsDirty && _site.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Filtered))
                return true;
            else
                return false;
        }

        #region Validation and Set methods

        /// <summary>
        /// Runs the checks in a fixed order and stops at the first failure: provider/transparent
        /// conflict, then LAN1, LAN2 and SFP, then the provider fields, then the GbE limit. Each
        /// failure either marks a control through errorProvider1 or shows a message box. The method
        /// returns true meaning "error found".
        /// </summary>
        bool IsDataValid()
        {
            // Old markers are cleared first, so only the current first problem stays marked.
            ClearAllErrors();

            // checking data

            // Transparent mode and Provider mode in parallel is not supported
            if (!CheckProviderAndNotTransparentVialation())
            {
                // A conflict has already been reported by message box inside the check, so the
                // method only signals the error here.
                return true;
            }

            // LAN1
            if (!IsPortParamsValid(m_LAN1Supported, cbIngressLAN1, cbEgressLAN1, pnLAN1Egress,
                                   m_IngressVLANIdLAN1, m_IngressVLANPriorityLAN1))
            {
                return true;
            }

            // LAN2
            if (!IsPortParamsValid(m_LAN2Supported, cbIngressLAN2, cbEgressLAN2, pnLAN2Egress,
                                   m_IngressVLANIdLAN2, m_IngressVLANPriorityLAN2))
            {
                return true;
            }

            // SFP
            if (!IsPortParamsValid(m_SFPSupported, cbIngressSFP, cbEgressSFP, pnSFPEgress,
                                   m_IngressVLANIdSFP, m_IngressVLANPrioritySFP))
            {
                return true;
            }

            // Provider
            if (IsProviderModeSelected)
            {
                // Provider fields are checked only when some egress combo is at index 3 or 4. Both
                // fields are mandatory, the ID must pass IsVlanIdOutOfRange, the priority must be
                // 0..7, and ProviderAvailable must be true.
                if (m_providerId.Text.Equals(string.Empty))
                {
                    errorProvider1.SetError(m_providerId, GlobalResource.VLANProviderIdMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANProviderTagging);
                    return true;
                }
                if (m_providerPriority.Text.Equals(string.Empty))
                {
                    errorProvider1.SetError(m_providerPriority, GlobalResource.VLANProviderPriorityMandatory + " " + GlobalResource.VLANWhenSelected + " " + GlobalResource.VLANProviderTagging);
                    return true;
                }
                // Value is a double and the cast truncates it; the empty-text cases were rejected
                // just above.
                if (IsVlanIdOutOfRange((int)m_providerId.Value))
                {
                    errorProvider1.SetError(m_providerId, GlobalConsts.IduVlanIdRangeText);
                    return true;
                }
                if (IsVlanPriorityOutOfRange((int)m_providerPriority.Value))
                {
                    errorProvider1.SetError(m_providerPriority, GlobalConsts.IduVlanPriorityRangeText);
                    return true;
                }
                if (ProviderAvailable == false)
                {
                    errorProvider1.SetError(m_providerId, GlobalResource.EhssNotWorkWithVlanProvider);
                    return true;
                }
            }

            // The GbE rule spans the combos of several ports, so it is reported by a message box
            // instead of a field marker.
            if (!IsGbeLimitCorrect)
            {
                 MessageBox.Show(GlobalResource.VLANFilterAndNotUntag, this.Text, MessageBoxButtons.OK);
                 return true;
            }



            // Every check passed, so no error is reported.
            return false;
        }

        /// <summary>
        /// Asks for confirmation, then sends the dirty groups to the site; declining returns false
        /// before anything is written. The prompt depends on the state: a defined site VLAN ID
        /// gives the management warning, otherwise a changed filtered-plus-provider setup gives the
        /// filtered warning, and anything else gives the generic prompt. After the setters, the
        /// result of the site's setObjData is returned.
        /// </summary>
        bool SetDataRequested()
        {
            if (m_IsSiteVlanIDDefined)
            {
                if (MessageBox.Show(GlobalResource.VLANManagementConfigured, this.Text,
                                         MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    return false;
            }
            else if (IsFilteredANDProviderSelectedAndChanged())
            {
                if (MessageBox.Show(GlobalResource.VLANFilteredIsDirty, this.Text,
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    return false;
            }
            else
            {
                if (MessageBox.Show(GlobalResource.VLANConfigurationIsDirty, this.Text,
                                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) == DialogResult.No)
                    return false;
            }

            // The order of the sets should be the following:
            // FilteredVIDs
            // PortVID
            // UntaggedVIDs
            // EgressModes
            // IngressModes

            // FilteredVIDs
            if (_site.VLANTaggingObj.IsLAN1FilteredVIDsDirty && _site.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Filtered)
            {
                // A filtered list is sent only when it is dirty and its port is currently in
                // filtered egress mode. This matches the pairing in IsVlanDirty.
                _site.SetVLAN_LAN1_FilteredVIDs();
            }

            if (_site.VLANTaggingObj.IsLAN2FilteredVIDsDirty && _site.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Filtered)
            {
                _site.SetVLAN_LAN2_FilteredVIDs();
            }

            if (_site.VLANTaggingObj.IsSFPFilteredVIDsDirty && _site.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Filtered)
            {
                _site.SetVLAN_SFP_FilteredVIDs();
            }

            // VLAN Port Default VID
            if (_site.VLANTaggingObj.IsPortDefVIDDirty)
            {
                // The port default VID has no mode condition; it is sent whenever it is dirty.
                _site.SetVLANPortDefVID();
            }

            //UntaggedVIDs
            if (_site.VLANTaggingObj.IsLAN1VIDsDirty && _site.VLANTaggingObj.LAN1.EgressMode.DataValue == eVLANEgressModes.Untagged)
            {
                // Untagged lists are sent only for ports currently in untagged egress mode, after
                // the filtered lists and the default VID.
                _site.SetVLAN_LAN1_UntaggedVIDs();
            }

            if (_site.VLANTaggingObj.IsLAN2VIDsDirty && _site.VLANTaggingObj.LAN2.EgressMode.DataValue == eVLANEgressModes.Untagged)
            {
                _site.SetVLAN_LAN2_UntaggedVIDs();
            }

            if (_site.VLANTaggingObj.IsSFPVIDsDirty && _site.VLANTaggingObj.SFP.EgressMode.DataValue == eVLANEgressModes.Untagged)
            {
                _site.SetVLAN_SFP_UntaggedVIDs();
            }

            // EgressModes
            if (_site.VLANTaggingObj.IsEgressModesDirty)
            {
                // Egress modes are sent after all VID lists, and ingress modes after them,
                // following the order listed above.
                _site.SetVLANEgressModes();
            }

            // IngressModes
            if (_site.VLANTaggingObj.IsIngressModesDirty)
            {
                _site.SetVLANIngressModes();
            }

            // Write data to device
            return _site.setObjData();
        }

        /// <summary>
        /// Returns false and shows an error when provider mode is combined with a
        /// non-provider-style setting on any port. For example: LAN1 egress at 3 and LAN2 ingress
        /// at 1 gives a count of 2, which is an error. If LAN1 lacks IInterfacePortWithFiltering,
        /// the method reports no conflict and returns true.
        /// </summary>
        bool CheckProviderAndNotTransparentVialation()
        {
            int transparentCnt = 0;

            // no ports support Filter if LAN is not support it too
            if (m_dataContext.LAN1 is IInterfacePortWithFiltering == false)
                return true;

            // Provider check which Ingress are set to NotTransparent and Egress set to untag\filter. 
            // set error "if Provider mode selected, all ingress and ingress must be set to tagged" 
            // with the error field as being setted to untagged\filter
            if (m_dataContext.LAN1 is IInterfacePortWithFiltering && IsProviderModeSelected)
            {
                // Starting at 1 means a single conflict brings the count to 2. The count is
                // compared only against 1, so in effect it answers "is there any conflict".
                transparentCnt = 1;

                if (m_LAN1Supported && cbIngressLAN1.SelectedIndex == 1 ||
                    m_LAN2Supported && cbIngressLAN2.SelectedIndex == 1 ||
                    m_SFPSupported && cbIngressSFP.SelectedIndex == 1) 
                {
                    // Tagged ingress (index 1) counts once in total, however many supported ports
                    // have it.
                    transparentCnt++;
                }

                // Egress transparent (1) or untag selected (2) adds one per port.
                if (m_LAN1Supported && cbEgressLAN1.SelectedIndex == 1 || cbEgressLAN1.SelectedIndex == 2)
                {
                    transparentCnt++;
                }

                if (m_LAN2Supported && cbEgressLAN2.SelectedIndex == 1 || cbEgressLAN2.SelectedIndex == 2)
                {
                    transparentCnt++;
                }

                if (m_SFPSupported && cbEgressSFP.SelectedIndex == 1 || cbEgressSFP.SelectedIndex == 2)
                {
                    transparentCnt++;
                }

                // Any conflict blocks the set; the message box is the only feedback, with no field
                // marker.
                if (transparentCnt > 1)
                {
                    // operation Failed
                    MessageBox.Show(GlobalResource.VLANProviderAndNotTransparent, this.Text, MessageBoxButtons.OK,
                                            MessageBoxIcon.Error);
                    return false;
                }
            }
            return true;
        } 
        #endregion

        #region Helper methods
        /// <summary>
        /// Prepares the layout for the site's hardware: it works out which ports exist, empties
        /// their boxes, and removes the rows of absent ports from the table. Exceptions are logged
        /// and swallowed.
        /// </summary>
        void InitView()
        {
            try
            {
                // LAN1 needs at least one LAN port and LAN2 at least two; SFP uses the site's own
                // SFP count. For example, a site with 1 LAN port and 0 SFP ports shows only the
                // LAN1 row.
                m_LAN1Supported = _site.SiteConfig.NumOfLanPorts > 0;
                m_LAN2Supported = _site.SiteConfig.NumOfLanPorts > 1;
                m_SFPSupported = _site.NumOfSfpPorts > 0;

                // Counts removed port rows so the table can be shrunk afterwards.
                int removedRows = 0;
                // do not show LAN1 params if not supported
                if (m_LAN1Supported)
                {
                    // Boxes of a supported port start empty rather than showing the designer's
                    // "0", until UpdateVLANTaggingParams loads data.
                    m_EgressVID1LAN1.Text = string.Empty;
                    m_EgressVID2LAN1.Text = string.Empty;
                    m_EgressVID3LAN1.Text = string.Empty;
                    m_EgressVID4LAN1.Text = string.Empty;
                    m_EgressVID5LAN1.Text = string.Empty;
                    m_EgressVID6LAN1.Text = string.Empty;
                    m_EgressVID7LAN1.Text = string.Empty;
                    m_EgressVID8LAN1.Text = string.Empty;
                    m_IngressVLANIdLAN1.Text = string.Empty;
                    m_IngressVLANPriorityLAN1.Text = string.Empty;
                }
                else
                {
                    // The row's label, ingress and egress panels leave the table. The fields still
                    // reference them, so later code that touches those controls still works.
                    removedRows++;
                    m_tablePanel.Controls.Remove(pnLAN1Ingress);
                    m_tablePanel.Controls.Remove(pnLAN1Egress);
                    m_tablePanel.Controls.Remove(pnLAN1);
                }

                // do not show LAN2 params if not supported
                if (m_LAN2Supported)
                {
                    m_EgressVID1LAN2.Text = string.Empty;
                    m_EgressVID2LAN2.Text = string.Empty;
                    m_EgressVID3LAN2.Text = string.Empty;
                    m_EgressVID4LAN2.Text = string.Empty;
                    m_EgressVID5LAN2.Text = string.Empty;
                    m_EgressVID6LAN2.Text = string.Empty;
                    m_EgressVID7LAN2.Text = string.Empty;
                    m_EgressVID8LAN2.Text = string.Empty;
                    m_IngressVLANIdLAN2.Text = string.Empty;
                    m_IngressVLANPriorityLAN2.Text = string.Empty;
                }
                else
                {
                    removedRows++;
                    m_tablePanel.Controls.Remove(pnLAN2Egress);
                    m_tablePanel.Controls.Remove(pnLAN2);
                    m_tablePanel.Controls.Remove(pnLAN2Ingress);
                }

                // do not show SFP params if not supported
                if (m_SFPSupported)
                {
                    m_EgressVID1SFP.Text = string.Empty;
                    m_EgressVID2SFP.Text = string.Empty;
                    m_EgressVID3SFP.Text = string.Empty;
                    m_EgressVID4SFP.Text = string.Empty;
                    m_EgressVID5SFP.Text = string.Empty;
                    m_EgressVID6SFP.Text = string.Empty;
                    m_EgressVID7SFP.Text = string.Empty;
                    m_EgressVID8SFP.Text = string.Empty;
                    m_IngressVLANIdSFP.Text = string.Empty;
                    m_IngressVLANPrioritySFP.Text = string.Empty;
                }
                else
                {
                    removedRows++;
                    m_tablePanel.Controls.Remove(pnSFP);
                    m_tablePanel.Controls.Remove(pnSFPEgress);
                    m_tablePanel.Controls.Remove(pnSFPIngress);
                }

                // set texts
                m_providerId.Text = string.Empty;
                m_providerPriority.Text = string.Empty;
                
                // set size
                m_tablePanel.RowCount -= removedRows;
                // Shrinks the table by the removed rows. With 1 LAN port and no SFP, removedRows
                // is 2, so RowCount goes from 4 to 2 and Height from 415 to 175.
                m_tablePanel.Height -= removedRows * ROW_SIZE;
                // The notice next to the provider group is filled from resources.
                clNotify.Text = GlobalResource.VLANProviderParamsInfo;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Enables the provider ID and priority boxes and labels only while provider mode is
        /// selected. When enabled, it fills them from the WAN part of the data; otherwise it
        /// empties them. It reads m_dataContext, so it is only valid after a load.
        /// </summary>
        void HandleProviderDataEnabled()
        {
            Boolean isEnabled = IsProviderModeSelected;
            m_providerId.Enabled = isEnabled;
            m_providerPriority.Enabled = isEnabled;
            lblProviderId.Enabled = isEnabled;
            lblProviderPriority.Enabled = isEnabled;

            // set value
            if (isEnabled)
            {
                m_providerId.Text = m_dataContext.WAN.VlanID;
                m_providerPriority.Text = m_dataContext.WAN.VLANPriority;
            }
            else
            {
                m_providerId.Text = string.Empty;
                m_providerPriority.Text = string.Empty;
            }
        }

        /// <summary>
        /// True when any of the three egress combos is at index 3 or 4. An unsupported port's combo
        /// never gets a data source, so its SelectedIndex stays -1 and never matches.
        /// </summary>
        Boolean IsProviderModeSelected
        {
            get
            {
                if (cbEgressLAN1.SelectedIndex == 3 || cbEgressLAN1.SelectedIndex == 4 || 
                    cbEgressLAN2.SelectedIndex == 3 || cbEgressLAN2.SelectedIndex == 4 ||
                    cbEgressSFP.SelectedIndex == 3 || cbEgressSFP.SelectedIndex == 4)
                    return true;
                else
                    return false;
            }
        }

        /// <summary>
        /// Applies only when provider mode is selected and the data reports IsGbeLimited. In that
        /// case any port at egress index 1, 2 or 5 fails, which leaves only 0, 3 and 4. For
        /// example, LAN1 at 3 with LAN2 at 2 returns false.
        /// </summary>
        Boolean IsGbeLimitCorrect
        {
            get
            {
                if (IsProviderModeSelected && m_dataContext.IsGbeLimited)
                {
                    // in GBE Limited, Untag Filtered is not possible
                    if (cbEgressLAN1.SelectedIndex == 5 ||
                        cbEgressLAN2.SelectedIndex == 5 ||
                        cbEgressSFP.SelectedIndex == 5)
                        return false;

                    // in GBE Limited, Transparent egress is not possible only tagged, untag selected
                    if (cbEgressLAN1.SelectedIndex == 1 ||
                        cbEgressLAN2.SelectedIndex == 1 ||
                        cbEgressSFP.SelectedIndex == 1)
                        return false;

                    // in GBE Limited, Untag selected for any port is also forbidden (in any port) 
                    if (cbEgressLAN1.SelectedIndex == 2 ||
                        cbEgressLAN2.SelectedIndex == 2 ||
                        cbEgressSFP.SelectedIndex == 2)
                        return false;
                }

                // Outside the GbE-limited provider case there is no restriction.
                return true;
            }
        }

        /// <summary>
        /// True only when the egress modes are dirty, some port is at index 5 (untag filtered), and
        /// some port is at index 3. Index 4 does not count here. For example, LAN1 at 5 and SFP at
        /// 3 returns true, but LAN1 at 5 and SFP at 4 returns false.
        /// </summary>
        Boolean IsFilteredANDProviderSelectedAndChanged()
        {
            Boolean isFilteredSelected = false;
            Boolean isProviderSelected = false;

            if (!_site.VLANTaggingObj.IsEgressModesDirty)
                return false;

            if (cbEgressLAN1.SelectedIndex == 5 ||
                cbEgressLAN2.SelectedIndex == 5 ||
                cbEgressSFP.SelectedIndex == 5)
                isFilteredSelected = true;

            if (cbEgressLAN1.SelectedIndex == 3 ||
                cbEgressLAN2.SelectedIndex == 3 ||
                cbEgressSFP.SelectedIndex == 3)
                isProviderSelected = true;

            if (isFilteredSelected)
                return isProviderSelected;
            else
                return false;
        }

        /// <summary>
        /// Validates one port and returns false on its first problem, after marking the offending
        /// control; unsupported ports always pass. Tagged ingress needs an ID and a priority within
        /// range. Untag egress modes need at least one VID, every VID in range, and no repeated
        /// VID.
        /// </summary>
        Boolean IsPortParamsValid(Boolean p_isSupported,
                                  ComboBox p_ingressMode, ComboBox p_egressMode, Panel p_panelVIDs,
                                  NumericalTextBox p_inVLANId, NumericalTextBox p_inVLANPriority)
        {
            try
            {
                if (p_isSupported)
                {
                    // if Tagged, VLAN Id and Priority are mandatory
                    if (p_ingressMode.SelectedIndex == 1)
                    {
                        // An empty ID or priority is reported as mandatory, with the
                        // tagged-ingress text appended.
                        if (p_inVLANId.Text.Equals(string.Empty))
                        {
                            string description = GlobalResource.VLANIdMandatory + " " + GlobalResource.VLANWhenSelected +
                                            " " + GlobalResource.VLANTagIngress;
                            errorProvider1.SetError(p_inVLANId, description);
                            return false;
                        }
                        if (p_inVLANPriority.Text.Equals(string.Empty))
                        {
                            string description = GlobalResource.VLANPriorityMandatory + " " + GlobalResource.VLANWhenSelected +
                                                " " + GlobalResource.VLANTagIngress;
                            errorProvider1.SetError(p_inVLANPriority, description);
                            return false;
                        }
                        // The range checks run only after the emptiness checks, so Value is read
                        // from non-empty text.
                        if (IsVlanIdOutOfRange((int)(p_inVLANId.Value)))
                        {
                            errorProvider1.SetError(p_inVLANId, GlobalConsts.IduVlanIdRangeText);
                            return false;
                        }
                        if (IsVlanPriorityOutOfRange((int)(p_inVLANPriority.Value)))
                        {
                            errorProvider1.SetError(p_inVLANPriority, GlobalConsts.IduVlanPriorityRangeText);
                            return false;
                        }
                        // If LAN1 lacks IInterfacePortWithFiltering, that is taken as a model-wide
                        // limit. Tagged ingress with a provider egress mode (3 or 4) is then
                        // rejected on this port: both combos are marked and a message box is
                        // shown.
                        if (m_dataContext.LAN1 is IInterfacePortWithFiltering == false &&
                            (p_egressMode.SelectedIndex == 3 || p_egressMode.SelectedIndex == 4) )
                        {
                            errorProvider1.SetError(p_egressMode, GlobalResource.VLANIngressProviderInvalid);
                            errorProvider1.SetError(p_ingressMode, GlobalResource.VLANIngressProviderInvalid);
                            MessageBox.Show(GlobalResource.VLANIngressProviderInvalid, this.Text, MessageBoxButtons.OK,
                                                    MessageBoxIcon.Error);
                            return false;
                        }
                    }

                    // if untag, at least one VLAN Id is mandatory
                    Boolean isVIDSelected = false;
                    if (p_egressMode.SelectedIndex == 2 || p_egressMode.SelectedIndex == 5)
                    {
                        // Scans from the end and stops at the first non-empty box; a single filled
                        // box is enough.
                        for (int i = p_panelVIDs.Controls.Count - 1; i >= 0; i--)
                        {
                            // first VID is actually a label at [0] not a textBox so casting problem must be avoided
                            if (p_panelVIDs.Controls[i] is NumericalTextBox &&
                                !((NumericalTextBox)(p_panelVIDs.Controls[i])).Text.Equals(string.Empty))
                            {
                                isVIDSelected = true;
                                break;
                            }
                        }

                        if (!isVIDSelected)
                        {
                            string description = GlobalResource.VLANIdOneIsMandatory + " " + GlobalResource.VLANWhenSelected;
                            string egressMode = p_egressMode.SelectedIndex == 2 ? GlobalResource.VLANUnTagSelectedVIDs : GlobalResource.VLANUnTagFilteredVIDs;
                            // Errors are attached to Controls[0], the "VLAN IDs:" label given the
                            // designer's add order. ClearAllErrors resets this marker.
                            errorProvider1.SetError(p_panelVIDs.Controls[0], description + " " + egressMode);
                            return false;
                        }

                        // check range and that no duplicate values exists
                        for (int i = p_panelVIDs.Controls.Count - 1; i >= 0; i--)
                        {
                            if (p_panelVIDs.Controls[i] is NumericalTextBox)
                            {
                                // 0 counts as unset and is skipped; otherwise the bounds are those
                                // of IsVlanIdOutOfRange.
                                int val = (int)((NumericalTextBox)(p_panelVIDs.Controls[i])).Value;
                                if ((val != 0 && val < 2) || val > 4094)
                                {
                                    errorProvider1.SetError(p_panelVIDs.Controls[0], GlobalConsts.IduVlanIdRangeText);
                                    return false;
                                }

                                // Counts boxes in the panel holding the same value, the box itself
                                // included, so a count above 1 means a repeat. For example, boxes
                                // holding 100, 100 and 200 give a count of 2 for 100 and report
                                // it.
                                var lstCount = p_panelVIDs.Controls.Cast<Control>().Where(a => a is NumericalTextBox && val != 0 && ((NumericalTextBox)(a)).Value == val).Count();
                                if (lstCount > 1)
                                {
                                    errorProvider1.SetError(p_panelVIDs.Controls[0], string.Format("VLAN ID {0} is set more than once.", val));
                                    return false;
                                }
                            }
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                // Any exception is logged and the port counts as invalid, without a field marker.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        /// <summary>
        /// Binds one supported port's controls to its model port. It runs on every load.
        /// </summary>
        void UpdatePortParams(Boolean p_isSupported, ComboBox p_ingressMode, ComboBox p_egressMode, Panel p_panelVIDs,
                              NumericalTextBox p_inVLANId, NumericalTextBox p_inVLANPriority, IInterfacePort p_portData)
        {
            if (p_isSupported)
            {

                // All four binding lists are cleared first so repeated loads do not throw on
                // duplicate bindings.
                p_inVLANId.DataBindings.Clear();
                p_inVLANPriority.DataBindings.Clear();
                p_ingressMode.DataBindings.Clear();
                p_egressMode.DataBindings.Clear();
                p_inVLANId.DataBindings.Add("Text", p_portData, "VlanID");
                p_inVLANPriority.DataBindings.Add("Text", p_portData, "VLANPriority");

                // The combo lists the port's available modes, and SelectedIndex is bound to
                // DataValueInt with DataSourceUpdateMode.Never. The binding is therefore
                // model-to-control only, and list position equals the mode number: a DataValueInt
                // of 2 selects the third entry.
                p_ingressMode.DataSource = p_portData.AvailableIngressModes;
                p_ingressMode.DisplayMember = "DisplayValue";
                p_ingressMode.DataBindings.Add("SelectedIndex", p_portData.IngressMode, "DataValueInt", false, DataSourceUpdateMode.Never);

                // update tooltips
                toolTip1.SetToolTip(p_inVLANId, GlobalConsts.IduVlanIdRangeText);
                toolTip1.SetToolTip(p_inVLANPriority, GlobalConsts.IduVlanPriorityRangeText);
                // Indexes 2 to 9 are the eight VID boxes, which follow the label at 0 and the
                // combo at 1 in the designer's add order.
                for (int i = 2; i < 10; i++)
                {
                    toolTip1.SetToolTip(p_panelVIDs.Controls[i], GlobalConsts.IduVlanIdRangeText);
                }

                // The egress combo gets the same one-way, position-equals-number binding as the
                // ingress combo.
                p_egressMode.DataSource = p_portData.AvailableEgressModes;
                p_egressMode.DisplayMember = "DisplayValue";
                p_egressMode.DataBindings.Add("SelectedIndex", p_portData.EgressMode, "DataValueInt", false, DataSourceUpdateMode.Never);


            }
        }

        /// <summary>
        /// Removes every marker that validation can set: ID and priority boxes, the VID label, both
        /// combos for each supported port, and the provider boxes.
        /// </summary>
        void ClearAllErrors()
        {
            if (m_LAN1Supported)
            {
                errorProvider1.SetError(m_IngressVLANIdLAN1, string.Empty);
                errorProvider1.SetError(m_IngressVLANPriorityLAN1, string.Empty);
                errorProvider1.SetError(lblVIDsEgressLAN1, string.Empty);
                errorProvider1.SetError(cbIngressLAN1, string.Empty);
                errorProvider1.SetError(cbEgressLAN1, string.Empty);
            }

            if (m_LAN2Supported)
            {
                errorProvider1.SetError(m_IngressVLANIdLAN2, string.Empty);
                errorProvider1.SetError(m_IngressVLANPriorityLAN2, string.Empty);
                errorProvider1.SetError(lblVIDsEgressLAN2, string.Empty);
                errorProvider1.SetError(cbIngressLAN2, string.Empty);
                errorProvider1.SetError(cbEgressLAN2, string.Empty);
            }

            if (m_SFPSupported)
            {
                errorProvider1.SetError(m_IngressVLANIdSFP, string.Empty);
                errorProvider1.SetError(m_IngressVLANPrioritySFP, string.Empty);
                errorProvider1.SetError(lblVIDsEgressSFP, string.Empty);
                errorProvider1.SetError(cbIngressSFP, string.Empty);
                errorProvider1.SetError(cbEgressSFP, string.Empty);
            }

            errorProvider1.SetError(m_providerId, string.Empty);
            errorProvider1.SetError(m_providerPriority, string.Empty);
        }
        #endregion

        #region Events
        /// <summary>
        /// Removes the handlers before adding them, so repeated loads never attach a handler twice.
        /// A double attachment would make one user change run the handler twice.
        /// </summary>
        void AddEvents()
        {
            RemoveEvents();

            if (m_LAN1Supported)
            {
                cbIngressLAN1.SelectedIndexChanged += new EventHandler(cbIngressLAN1_SelectedIndexChanged);
                cbEgressLAN1.SelectedIndexChanged += new EventHandler(cbEgressLAN1_SelectedIndexChanged);
           
            }

            if (m_LAN2Supported)
            {
                cbIngressLAN2.SelectedIndexChanged += new EventHandler(cbIngressLAN2_SelectedIndexChanged);
                cbEgressLAN2.SelectedIndexChanged += new EventHandler(cbEgressLAN2_SelectedIndexChanged);
            }

            if (m_SFPSupported)
            {
                cbIngressSFP.SelectedIndexChanged += new EventHandler(cbIngressSFP_SelectedIndexChanged);
                cbEgressSFP.SelectedIndexChanged += new EventHandler(cbEgressSFP_SelectedIndexChanged);
            }
        }

        /// <summary>
        /// Removing a handler that is not attached does nothing, so the first call is a no-op. Only
        /// supported ports are touched.
        /// </summary>
        void RemoveEvents()
        {
            if (m_LAN1Supported)
            {
                cbIngressLAN1.SelectedIndexChanged -= cbIngressLAN1_SelectedIndexChanged;
                cbEgressLAN1.SelectedIndexChanged -= cbEgressLAN1_SelectedIndexChanged;
            }

            if (m_LAN2Supported)
            {
                cbIngressLAN2.SelectedIndexChanged -= cbIngressLAN2_SelectedIndexChanged;
                cbEgressLAN2.SelectedIndexChanged -= cbEgressLAN2_SelectedIndexChanged;
            }

            if (m_SFPSupported)
            {
                cbIngressSFP.SelectedIndexChanged -= cbIngressSFP_SelectedIndexChanged;
                cbEgressSFP.SelectedIndexChanged -= cbEgressSFP_SelectedIndexChanged;
            }
        }
        #endregion

        /// <summary>
        /// 0 is accepted as unset, 1 is rejected, 2..4094 are accepted and 4095 is rejected. The
        /// typing clamp in VLANId_ValueChanged can leave a 1, which this check then rejects.
        /// </summary>
        Boolean IsVlanIdOutOfRange(int val)
        {
            return (val != 0 && val < 2) || val > 4094;
        }

        /// <summary>
        /// Accepts 0..7; the typing clamp already stops at 6.
        /// </summary>
        Boolean IsVlanPriorityOutOfRange(int val)
        {
            return val < 0 || val > 7;
        }

        /// <summary>
        /// Locks the table's controls one level deep inside each panel: combos are disabled, and
        /// NumericalTextBoxes are made read-only and given their shown text through
        /// UpdateInitialValue. Labels are left as they are.
        /// </summary>
        void ApplyReadOnlyMode()
        {
            try
            {
                foreach (Control ctl in m_tablePanel.Controls)
                {
                    if (ctl is Panel)
                    {
                        foreach (Control inCtl in ctl.Controls)
                        {
                            if (inCtl is ComboBox)
                            {
                                (inCtl as ComboBox).Enabled = false;
                            }
                            else if (inCtl is NumericalTextBox)
                            {
                                (inCtl as NumericalTextBox).ReadOnly = true;
                                (inCtl as NumericalTextBox).UpdateInitialValue((inCtl as NumericalTextBox).Text);
                            }
                        }
                    }
                }
                // The provider boxes sit in grProvider inside panelBottom, outside m_tablePanel,
                // so the loop above misses them and they are locked here.
                m_providerId.ReadOnly = true;
                m_providerPriority.ReadOnly = true;
            }
            catch (Exception ex)
            {
                // Exceptions are logged and swallowed, which can leave some controls editable.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
}
