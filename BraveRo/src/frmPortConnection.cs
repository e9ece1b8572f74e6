/*
 * Edits which port pairs of a local or remote site are connected, held as a flag set. The
 * constructor subscribes to the site's events and raises the port-connection query. When the query
 * completes the site's value is stored and the combos are filled, and each combo change updates a
 * working copy. OK writes the working copy only if it differs from the stored value.
 */
using System;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo
{
    public partial class frmPortConnection : FormEx
    {
        /// <summary>
        /// Value read from the site when the query completes; compared with the working copy to
        /// decide whether OK writes.
        /// </summary>
        private BLConsts.ePortConnectionType _sitePortConfiguration;
        /// <summary>
        /// Working copy; starts with no flags and is built up by the combos' change events as
        /// SetConnectionValues selects their entries.
        /// </summary>
        private BLConsts.ePortConnectionType _currentPortConfiguration;

        private readonly CODUReflectionObj _site;

        private bool IsDataDirty
        {
            get
            {
                return _sitePortConfiguration != _currentPortConfiguration;
            }
        }

        public frmPortConnection(GlobalConsts.eCommunityType communityType)
            : base()
        {
            switch (communityType)
            {
                case GlobalConsts.eCommunityType.LOCAL_SITE:
                    _site = Link.LocalSiteReflector;
                    break;
                case GlobalConsts.eCommunityType.REMOTE_SITE:
                    _site = Link.RemoteSiteReflector;
                    break;
            }

            InitializeComponent();
            AddEvents();
            // Handlers are also detached on close, covering a form closed before the query
            // completes.
            FormClosed += (sender, e) => RemoveEvents();
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.PORT_CONNECTION_QUERY, null, communityType);
        }

        private void ConnectionValueChanged(object sender, EventArgs e)
        {
            if (sender is ComboBox)
            {
                ComboBox cb = sender as ComboBox;
                BLConsts.ePortConnectionType? portConnectionType = null;

                switch (cb.Name)
                {
                    case "lan1lan2Combo":
                        portConnectionType = BLConsts.ePortConnectionType.LAN1_LAN2;
                        break;
                    case "lan1sfpCombo":
                        portConnectionType = BLConsts.ePortConnectionType.LAN1_SFP;
                        break;
                    case "lan2sfpCombo":
                        portConnectionType = BLConsts.ePortConnectionType.LAN2_SFP;
                        break;
                    default:
                        break;
                }

                // Index 0 is "Connected" in every combo, so it sets the flag and index 1 clears
                // it.
                if (portConnectionType != null)
                    PortConfigurationChanged(cb.SelectedIndex == 0, portConnectionType.Value);
            }
        }

        private void CancelClick(object sender, EventArgs e)
        {
            Close();
        }

        private void OkClick(object sender, EventArgs e)
        {
            if (IsDataDirty)
            {
                _site.PortConnectionsConfiguration = _currentPortConfiguration;

                // write data back to unit.
                _site.setObjData();
            }

            // The OK button has no DialogResult, so the form is closed explicitly after the write.
            Close();
        }

        private void SiteDataUpdated(GlobalConsts.eQueryStages queryStage)
        {
            if (queryStage == GlobalConsts.eQueryStages.QUERY_COMPLETE)
            {
                // Detached after the first completed query so later updates do not replace the
                // stored value.
                RemoveEvents();

                _sitePortConfiguration = _site.PortConnectionsConfiguration;

                // The update may arrive off the UI thread, so control changes are marshalled with
                // BeginInvoke.
                if (InvokeRequired)
                    BeginInvoke(new MethodInvoker(SetConnectionValues));
                else
                    SetConnectionValues();
            }
        }

        private void SetConnectionValues()
        {
            // The LAN1-LAN2 pair is shown only with more than one LAN port; a hidden combo never
            // adds its flag to the working copy.
            bool hasLanPorts = _site.SiteConfig.NumOfLanPorts > 1;

            lan1lan2Lbl.Visible = hasLanPorts;
            lan1lan2Combo.Visible = hasLanPorts;

            if (hasLanPorts)
            {
                lan1lan2Combo.Enabled = !Link.BLCLAdapter.ReadOnlyMode;
                // Flag set gives index 0, clear gives index 1; setting the index raises
                // ConnectionValueChanged, which copies the flag into the working set.
                lan1lan2Combo.SelectedIndex = Convert.ToInt32((_sitePortConfiguration & BLConsts.ePortConnectionType.LAN1_LAN2) == 0);
            }

            // Both SFP pairs are shown when the site has at least one SFP port.
            bool hasSfps = _site.NumOfSfpPorts > 0;

            lan1sfpLbl.Visible = hasSfps;
            lan1sfpCombo.Visible = hasSfps;

            if (hasSfps)
            {
                lan1sfpCombo.Enabled = !Link.BLCLAdapter.ReadOnlyMode;
                lan1sfpCombo.SelectedIndex = Convert.ToInt32((_sitePortConfiguration & BLConsts.ePortConnectionType.LAN1_SFP) == 0);
            }

            hasSfps = _site.NumOfSfpPorts > 0;

            lan2sfpLbl.Visible = hasSfps;
            lan2sfpCombo.Visible = hasSfps;

            if (hasSfps)
            {
                lan2sfpCombo.Enabled = !Link.BLCLAdapter.ReadOnlyMode;
                lan2sfpCombo.SelectedIndex = Convert.ToInt32((_sitePortConfiguration & BLConsts.ePortConnectionType.LAN2_SFP) == 0);
            }
        }

        private void SiteFailedGetData(GlobalConsts.eCommunityType communityType, GlobalConsts.eQueryStages queryStage)
        {
            // When the query fails the form closes without any message.
            if (queryStage == GlobalConsts.eQueryStages.QUERY_COMPLETE)
            {
                RemoveEvents();
                if (InvokeRequired)
                    BeginInvoke(new MethodInvoker(Close));
                else
                    Close();
            }
        }

        private void AddEvents()
        {
            _site.DataUpdated += SiteDataUpdated;
            _site.FailedGetData += SiteFailedGetData;
        }

        private void RemoveEvents()
        {
            _site.DataUpdated -= SiteDataUpdated;
            _site.FailedGetData -= SiteFailedGetData;
        }

        private void PortConfigurationChanged(bool isConnected, BLConsts.ePortConnectionType value)
        {
            // OR adds an absent flag and subtraction removes a present one without touching other
            // flags; the HasFlag checks make repeated selections do nothing. Example:
            // LAN1_LAN2|LAN1_SFP with LAN1_SFP disconnected leaves LAN1_LAN2.
            if (isConnected && !_currentPortConfiguration.HasFlag(value))
            { 
               _currentPortConfiguration |= value; 
               return;
            }

            if (!isConnected && _currentPortConfiguration.HasFlag(value))
                _currentPortConfiguration -= value;
        }
    }
}
