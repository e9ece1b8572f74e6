/*
 * Shows the admin channels that exist among the supplied channel items as a checkable list and
 * writes the choice back to the sites as a 0/1 list. On load it reads the site reflectors and the
 * admin channel table, subscribes to the master site's events and raises the preferred-channels
 * query. The list is filled only when that query's update arrives with a non-empty preferred list.
 * OK sends one flag per admin channel to the master and slave sites.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo.Forms
{
    public partial class frmPreferredChannels : FormEx
    {
        private CODUSiteReflection2000 _masterSite;
        private CODUSiteReflection2000 _slaveSite;
        /// <summary>
        /// Template items; the list view gets clones of these, matched by text, never the
        /// originals.
        /// </summary>
        private List<ListViewItem> _channels;
        /// <summary>
        /// Admin channel table keyed by frequency value and ordered by key; key order fixes the
        /// position of every flag in the preferred list, both when read and when written.
        /// </summary>
        private SortedList<int, bool> _adminChannels;
        private int _cbw;

        public frmPreferredChannels(ArrayList channels, int cbw)
        {
            _channels = channels.OfType<ListViewItem>().ToList();
            _cbw = cbw;

            InitializeComponent();

            UIMethods.ApplyCultureToForm(this);
        }

        private void frmPreferedChannelsLoadHandler(object sender, EventArgs e)
        {
            _masterSite = (CODUSiteReflection2000)Link.MasterSiteReflector;
            _slaveSite = (CODUSiteReflection2000)Link.SlaveSiteReflector;

            // Without a frequency manager the table stays null, and both building and saving the
            // list then stop early.
            if(Link.FrequencyManager != null)
            {
                _adminChannels = Link.FrequencyManager.GetAdminChannelsFreqList(Link.MasterSiteReflector.MasterCommunityType, _cbw);
            }

            AddEvents();

            // Raised after subscribing, so the query's update reaches the handlers.
            RiseBlInterrupt();
        }

        protected override void OnFormClosed(FormClosedEventArgs e)
        {
            RemoveEvents();
            base.OnFormClosed(e);
        }

        private void SiteFailedGetDataHandler(GlobalConsts.eCommunityType communityType, GlobalConsts.eQueryStages queryStage)
        {
            if (queryStage == GlobalConsts.eQueryStages.SET_PREFERRED_CHANNELS_QUERY)
            {
                MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed,
                    this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        private void SiteDataUpdatedHandler(GlobalConsts.eQueryStages p_queryStage)
        {
            if (p_queryStage != GlobalConsts.eQueryStages.SET_PREFERRED_CHANNELS_QUERY)
                return;

            // A missing or empty preferred list leaves the list view empty without any message.
            if (_masterSite.PreferedChannelsList != null &&
                _masterSite.PreferedChannelsList.Count > 0)
            {
                BuildAvailableChannelsList(_channels, _masterSite.PreferedChannelsList);
            }
        }

        private void BtnOkClickHandler(object sender, EventArgs e)
        {
            SetPreferedChannels();
        }

        private void BtnCancelClickHandler(object sender, EventArgs e)
        {
            Close();
        }

        private void BtnUncheckAllClickHandler(object sender, EventArgs e)
        {
            UpdateItemsSelection(false);
        }

        private void BtnCheckAllClickHandler(object sender, EventArgs e)
        {
            UpdateItemsSelection(true);
        }

        private void AddEvents()
        {
            _masterSite.DataUpdated += SiteDataUpdatedHandler;
            _masterSite.FailedGetData += SiteFailedGetDataHandler;
        }

        private void RemoveEvents()
        {
            _masterSite.DataUpdated -= SiteDataUpdatedHandler;
            _masterSite.FailedGetData -= SiteFailedGetDataHandler;
        }

        private void BuildAvailableChannelsList(List<ListViewItem> channels, List<int> preferedList)
        {
            try
            {
                bool isFail = false;

                if (channels == null || channels.Count == 0)
                {
                    isFail = true;
                }
                if (preferedList == null || preferedList.Count == 0)
                {
                    isFail = true;
                }
                if (_adminChannels == null)
                {
                    isFail = true;
                }

                if (isFail)
                {
                    MessageBox.Show(GlobalResource.frmCnfgMilRTMsg_LoadFailed, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                    return;
                }

                int counter = 0;

                // Example: keys 1000 (true), 1500 (false), 2000 (true) with flags [1,0,0] add
                // "1.000" checked and "2.000" unchecked; 1500 is skipped but still uses flag index
                // 1.
                foreach (var item in _adminChannels.Keys)
                {
                    if (_adminChannels[item])
                    {
                        // The key is divided by 1000 and formatted with three decimals in the
                        // current culture, so 2412 becomes "2.412"; item text must match this
                        // exactly.
                        string channel = string.Format("{0:0.000}", item / 1000.0);

                        if (channels.Any(a => a.Text.Equals(channel)))
                        {
                            var newItem = (ListViewItem)channels.First(a => a.Text.Equals(channel)).Clone();
                            newItem.Checked = preferedList[counter] == 1;
                            lstAvailableChannels.Items.Add(newItem);
                        }
                    }

                    // Counted for every key, disabled ones included, so flags are indexed by
                    // position in the whole table.
                    counter++;
                }

                lstAvailableChannels.RefreshList();
            }
            catch (Exception ex)
            {
                // Exceptions are only logged; items added before the failure stay in the list.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Builds one flag per admin key in table order: 1 when a checked list item has the key's
        /// formatted text, otherwise 0, so disabled keys and unchecked channels both get 0.
        /// </summary>
        private void SetPreferedChannels()
        {
            if (_adminChannels == null)
            {
                return;
            }

            List<int> preferedChannels = new List<int>();

            foreach (var item in _adminChannels.Keys)
            {
                string channel = string.Format("{0:0.000}", item / 1000.0);
                preferedChannels.Add(lstAvailableChannels.Items.OfType<ListViewItem>().Any(a => a.Text.Equals(channel) && a.Checked) ? 1 : 0);
            }

            if (_masterSite != null)
            {
                _masterSite.PreferedChannelsList = preferedChannels;
                // The master write's result is not checked; only a failed slave write is reported.
                _masterSite.setObjData();
            }
            
            if(_slaveSite != null)
            {
                _slaveSite.PreferedChannelsList = preferedChannels;
                if (!_slaveSite.setObjData())
                {
                    MessageBox.Show(GlobalResource.genMsg_SET_FAILED, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Error);
                }
            }
        }
        
        /// <summary>
        /// raise query so we could get available channels
        /// </summary>
        private void RiseBlInterrupt()
        {
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.SET_PREFERRED_CHANNELS_QUERY, null, Link.MasterSiteReflector.MasterCommunityType);
        }

        private void UpdateItemsSelection(bool isChecked)
        {
            // Changes check states only; nothing is sent to the sites until OK.
            lstAvailableChannels.Items.OfType<ListViewItem>().ForEach(a => a.Checked = isChecked);
        }
    }
}
