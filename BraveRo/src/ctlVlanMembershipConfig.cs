/*
 * Shows and edits a VLAN membership table and the untagged-frame handling for up to three ports
 * (LAN1, LAN2, SFP), and writes changes back through a site reflection object. The host sets
 * SiteReflector first, which hides the rows and columns of unsupported ports. It then calls
 * UpdateInternalData with an IVlanMembershipConfig, which fills the action combos, the tag text
 * boxes and the grid rows. The grid and text-box handlers check input as it is typed, and
 * IsErrorOnPage checks the whole page. IsVlanDirty compares the view with the loaded config and,
 * when asked, encodes the changed parts into strings for the site and commits them with
 * setObjData.
 */
using System;
using System.Collections.Generic;
using System.Collections.Extensions;
using System.Linq;
using System.Text;
using System.Windows.Forms;

using WmuxCommonCS;
using WmuxBusinessLogic;


namespace BraveRo
{
    public partial class ctlVlanMembershipConfig : UserControlEx, IVlanPresentor
    {
        #region consts

        /// <summary>
        /// Grid column indices of the three port checkbox columns; column 0 holds the VLAN ID, so
        /// port index N in the parallel lists maps to column N + 1.
        /// </summary>
        private const int LAN_ONE_CELL_IND = 1;
        private const int LAN_TWO_CELL_IND = 2;
        private const int SFP_PORT_CELL_IND = 3;
        /// <summary>
        /// Pixel height taken off the table panel for each port row that is removed because the
        /// port is not supported.
        /// </summary>
        private const int PORT_ROW_HIGHT = 45;
        private const string VLAN_ID_COLUMN_NAME = "clmnVlanId";
        private const string LAN_ONE_COLUMN_NAME = "clmnLanOne";
        private const string LAN_TWO_COLUMN_NAME = "clmnLanTwo";
        private const string SFP_PORT_COLUMN_NAME = "clmnSfpPort";
        /// <summary>
        /// Separator appended after each value in the untagged-handle and tag-parameter strings
        /// sent to the site.
        /// </summary>
        private const char PIPE = '|';
        private const string FIELD_CANNOT_BE_EMPTY = "VLAN ID field cannot be Empty";
        private const string INVALID_DATA_ENTERED = "Invalid data entered in cell";
        private const string VALUE_IS_ALREADY_IN_LIST = "The VLAN ID {0} is already entered to Membership list."; 
        private const string VLAN_ID_IS_NOT_IN_MEMBERSHIP = "VLAN ID is not in Membership List";
        private const string PORT_IS_NOT_IN_MEMBERSHIP = "VLAN and port is not in Current Membership List configuration";
        /// <summary>
        /// Format for the counter label: rows in the grid, then the row capacity taken from the
        /// config.
        /// </summary>
        private const string CONFIGURED_NUMBER = "Configured {0} of {1} VLAN IDs";
        #endregion

        #region Private Fields

        /// <summary>
        /// Config set by UpdateInternalData; most other members read it, so it must be loaded
        /// before the user interacts with the control.
        /// </summary>
        private IVlanMembershipConfig _membershipConfig;
        /// <summary>
        /// Backing list reused by VlanIdList; it is cleared and refilled on every get, so a caller
        /// holding it sees its contents replaced on the next read.
        /// </summary>
        private List<int> _vlanIdsList;
        /// <summary>
        /// The lists below are filled in InitControlsData and indexed 0 = LAN1, 1 = LAN2, 2 = SFP,
        /// matching UntaggedHandle, TagVlanId and TagPriotity in the config.
        /// </summary>
        private List<ComboBox> _actionComboList;
        private List<NumericalTextBox> _vlanIdTextList;
        private List<NumericalTextBox> _vlanPriorityTextList;
        private List<Label> _vlanIdLabelList;
        private List<Label> _vlanPriorityLabelList;
        /// <summary>
        /// Built in InitView in the same port order; IsDataValid checks tag fields only for ports
        /// flagged true here.
        /// </summary>
        private List<bool> _supportedInterfacesList;
        private CODUSiteReflection2000 _site;
        private bool _isReadOnlyMode;
        private bool _LanOneSupported;
        private bool _LanTwoSupported;
        private bool _SfpPortSupported;
        #endregion
        #region Public Fields/Properties
        /// <summary>
        /// Rebuilds the list from the grid on each read and keeps only rows whose VLAN cell parses
        /// to a positive number, so empty or non-numeric rows are left out. Duplicates are kept,
        /// which lets the cell-change handler detect them.
        /// </summary>
        public List<int> VlanIdList
        {
            get
            {
                if (_vlanIdsList == null)
                {
                    _vlanIdsList = new List<int>();
                }
                _vlanIdsList.Clear();
                //If there is no data in the list the property will hold empty List
                if (dataView.Rows.Count > 0)
                {

                        for (int index = 0; index < dataView.Rows.Count; index++)
                        {
                            // GetVlanCellValue returns 0 for null, empty or unparseable cells, so
                            // such rows are skipped here.
                            if (GetVlanCellValue(index) > 0)
                            {
                                _vlanIdsList.Add(GetVlanCellValue(index));
                            }
                        }
                    
                }
                return _vlanIdsList;
            }
        }
        public bool ProviderAvailable { private get; set; }

        /// <summary>
        /// Setting the site also reshapes the view for the site's port counts, so this must be set
        /// before InitView's results are needed and before data is loaded.
        /// </summary>
        public CODUSiteReflection2000 SiteReflector
        {
            set
            {
                _site = value;
                InitView();
            }
        }

        #endregion
        #region Ctrl
        public ctlVlanMembershipConfig()
        {
            InitializeComponent();
            // Runs after InitializeComponent because it wires the designer-created controls into
            // the parallel lists and binds the combos.
            InitControlsData();
        }
        #endregion
        #region Handlers
        /// <summary>
        /// Shared by all three action combos. The Tag holds the port index and is set only in
        /// UpdateInternalData, so selection changes made while the combos are being bound, before
        /// the Tag is set, are ignored.
        /// </summary>
        private void cmbUntaggedActionSelectedIndexChangedHandler(object sender, EventArgs e)
        {
            ComboBox cmbTmp = (ComboBox)sender;
            if (cmbTmp.Tag == null)
            {
                return;
            }
            int comboIndex = (int)cmbTmp.Tag;
            UpdateComboState(cmbTmp, comboIndex);
        }

        /// <summary>
        /// Adds an empty row: blank VLAN ID and all three ports unchecked as the string "False",
        /// which GetPortStateCellValue parses back to false.
        /// </summary>
        private void btnAddClickHandler(object sender, EventArgs e)
        {
            string strFalse = false.ToString();
            dataView.Rows.Add(new string[] { string.Empty, strFalse, strFalse, strFalse});
        }

        /// <summary>
        /// At most 24 rows fit in the encoded membership string. Add is disabled once 24 rows
        /// exist, and Add Range at 23, so a range always has room for at least one more row.
        /// </summary>
        private void dataViewRowsAddedHandler(object sender, DataGridViewRowsAddedEventArgs e)
        {
            if(dataView.Rows.Count >= 24)
            {
                btnAdd.Enabled = false;
            }
            if(dataView.Rows.Count >= 23)
            {
                btnAddRange.Enabled = false;
            }
            UpdteVlanCountLable();
        }

        /// <summary>
        /// Mirrors the row-added limits: each button is enabled again once the count drops below
        /// its limit.
        /// </summary>
        private void dataViewRowsRemovedHandler(object sender, DataGridViewRowsRemovedEventArgs e)
        {
            if(dataView.Rows.Count < 24)
            {
                btnAdd.Enabled = true;
            }
            if(dataView.Rows.Count < 23)
            {
                btnAddRange.Enabled = true;
            }
            UpdteVlanCountLable();
        }
        /// <summary>
        /// Needs a loaded config, because the dialog is given the row capacity and the current IDs
        /// so it can limit and de-duplicate the range.
        /// </summary>
        private void btnAddRangeHandler(object sender, EventArgs e)
        {
            if(_membershipConfig == null)
            {
                return;
            }
            frmVlanMembershipAddRangeDialog addRangeForm =
                   new frmVlanMembershipAddRangeDialog(_membershipConfig.MembershipPorts.Count, VlanIdList);
            addRangeForm.LinkSite = _site;
            addRangeForm.ShowDialog();
            if(addRangeForm.IsValid)
            {
                // Each ID in the range becomes one row with the same three port states from the
                // dialog; every add fires dataViewRowsAddedHandler, which updates the buttons and
                // the counter.
                addRangeForm.RangeVlanIDs.ForEach(a => dataView.Rows.Add(a.ToString(), addRangeForm.PortsStates[0].ToString(),
                    addRangeForm.PortsStates[1].ToString(), addRangeForm.PortsStates[2].ToString()));
            }
        }

        /// <summary>
        /// The grid reuses one editing TextBox across cells, so the handler is removed before it is
        /// added again to keep it attached only once. It filters keys only while a column-0 cell is
        /// being edited.
        /// </summary>
        private void dataViewEditingControlShowingHandler(object sender, DataGridViewEditingControlShowingEventArgs e)
        {
            if (dataView.CurrentCell.ColumnIndex == 0) // Sets Key press event for VlanID Column
            {
                if (e.Control as TextBox != null)
                {
                    TextBox tb = e.Control as TextBox;
                    tb.KeyPress -= tbKeyPressHandler;
                    tb.KeyPress += tbKeyPressHandler;
                }
            }            
        }
        /// <summary>
        /// Lets digits, Back and Delete through. Any other key is swallowed by setting Handled.
        /// </summary>
        private static void tbKeyPressHandler(object sender, KeyPressEventArgs e)
        {
            if (!Char.IsDigit(e.KeyChar))
            {
                switch (e.KeyChar)
                {
                    case (char)Keys.Back: return;
                    case (char)Keys.Delete: return;
                    default: e.Handled = true; break;
                }
            }
        }

        private void dataViewCellValueChangedHandler(object sender, DataGridViewCellEventArgs e)
        {
            int val;
            // Only the VLAN ID column is validated; checkbox changes need no check here.
            if (e.ColumnIndex != 0) // Data Validation only for VlanID Column
            {
                return;
            }
            
                if (dataView.IsCurrentCellDirty)
                {
                    DataGridViewCell cell = dataView[e.ColumnIndex, e.RowIndex];
                    string cellVal = cell.EditedFormattedValue.ToString();
                    if (string.IsNullOrEmpty(cellVal))
                    {
                        cell.ErrorText = FIELD_CANNOT_BE_EMPTY;
                        return;
                    }
                    if (!int.TryParse(cellVal, out val))
                    {
                        cell.ErrorText = INVALID_DATA_ENTERED;
                        return;
                    }
                    // Clamps instead of rejecting. For example, typing 5000 writes 4094 back into
                    // the cell and continues the checks with 4094.
                    if (val > 4094)
                    {
                        dataView.Rows[e.RowIndex].Cells[0].Value = 4094;
                        val = 4094;
                    }
                    // A value of 0 becomes 1 here and then fails the next check, so the cell shows
                    // the 2-4094 range error while holding 1.
                    if (val < 1)
                    {
                        dataView.Rows[e.RowIndex].Cells[0].Value = 1;
                        val = 1;
                    }
                    if (val < 2)
                    {
                        cell.ErrorText = GlobalResource.frmCnfgMilRTMsg_VlanIdRange
                                + " " + 2 + "-" + 4094;
                        return;
                    }
                    //Checks if VlanID is duplicated
                    if (VlanIdList.Where(a => a == val).Count() > 1)
                    {
                        cell.ErrorText = string.Format(VALUE_IS_ALREADY_IN_LIST, val);
                        return;
                    }
                    // Reached only when every check passes; this clears an error left by an
                    // earlier edit.
                    cell.ErrorText = string.Empty;
                }
            
        }

        /// <summary>
        /// Clamps a tag VLAN ID text box to 1..4094. Empty text is left alone so that IsDataValid
        /// can report it as empty.
        /// </summary>
        private void VlanIdValueChangedHandler(object sender, EventArgs e)
        {
            NumericalTextBox tbTmp = sender as NumericalTextBox;
            if (tbTmp == null)
            {
                return;
            }
            if (!tbTmp.Text.Equals(String.Empty) && Convert.ToInt32(tbTmp.Text) > 4094)
            {
                tbTmp.Value = 4094;
            }
            if (!tbTmp.Text.Equals(String.Empty) && Convert.ToInt32(tbTmp.Text) < 1)
            {
                tbTmp.Value = 1;
            }
        }
        /// <summary>
        /// Clamps a tag priority text box to 0..6, the same range IsVlanPriorityOutOfRange accepts.
        /// </summary>
        private void VlanPriorityValueChangedHandler(object sender, EventArgs e)
        {
            NumericalTextBox tbTmp = sender as NumericalTextBox;
            if (tbTmp == null)
            {
                return;
            }
            if (!tbTmp.Text.Equals(String.Empty) && Convert.ToInt32(tbTmp.Text) > 6)
            {
                tbTmp.Value = 6;
            }
            if (!tbTmp.Text.Equals(String.Empty) && Convert.ToInt32(tbTmp.Text) < 0)
            {
                tbTmp.Value = 0;
            }
        }
        #endregion

        #region Public methods

        /// <summary>
        /// Updates Vlan Data from Reflection Object, 
        /// called after onNewMessage normally.
        /// </summary>
        /// <param name="data">IVlanMembershipConfig reference</param>
        public void UpdateInternalData(object data)
        {
            try
            {
                // Any failure in the loading below, including a wrong data type here, is caught
                // and logged, and the view is left partly filled.
                _membershipConfig = (IVlanMembershipConfig)data;

                for (int portIndex = 0; portIndex < _actionComboList.Count; portIndex++)
                {
                    // SelectedValue is set before Tag. On the first load Tag is still null, so the
                    // change handler does nothing and the explicit UpdateComboState call below
                    // applies the tag-field state.
                    _actionComboList[portIndex].SelectedValue = _membershipConfig.UntaggedHandle[portIndex];
                    _actionComboList[portIndex].Tag = portIndex;
                    UpdateComboState(_actionComboList[portIndex], portIndex);
                }
                // Rows are rebuilt from scratch. Each Clear and Add fires the row handlers, which
                // update the button limits and the counter.
                dataView.Rows.Clear();
                //Loads VLAN Rows One by One 
                string strFalse = false.ToString();
                foreach (IPortMembership port in _membershipConfig.MembershipPorts)
                {
                    // Entries with VLAN ID 0 are treated as empty slots and are not shown.
                    if (port.VlanId > 0)
                    {
                        // LAN2 and SFP states are forced to "False" when that port is not
                        // supported; LAN1 is always taken from the config.
                        dataView.Rows.Add(new string[] { port.VlanId.ToString(),port.Lan1.ToString(),
                        _LanTwoSupported ? port.Lan2.ToString() : strFalse,
                        _SfpPortSupported ? port.Sfp.ToString() : strFalse });
                    }
                }
                //Checks if View state is read only
                ApplyReadOnlyMode();
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Returns true when the grid, the untagged-handle combos or the tag fields differ from the
        /// loaded config. With isSetRequired it also sends each changed group to the site and
        /// returns the result of setObjData. Any exception is logged and gives false.
        /// </summary>
        public bool IsVlanDirty(bool isSetRequired = false)
        {
            try
            {
                bool retVal, membershipTableDirty, tagParamDirty, untaggedHandleDirty;
                retVal = membershipTableDirty = tagParamDirty = untaggedHandleDirty = false;
                
                
                #region CheckIfDirty
                // A different row count compared with the non-zero entries in the config counts as
                // a change without comparing rows. Otherwise rows are compared position by
                // position with MembershipPorts.
                if(dataView.Rows.Count == _membershipConfig.MembershipPorts.Where(a => a.VlanId > 0).Count())
                {
                for (int row = 0; row < dataView.Rows.Count; row++)
                {
                    if (GetVlanCellValue(row) != _membershipConfig.MembershipPorts[row].VlanId ||
                        GetPortStateCellValue(LAN_ONE_COLUMN_NAME, row) != _membershipConfig.MembershipPorts[row].Lan1 ||
                        GetPortStateCellValue(LAN_TWO_COLUMN_NAME, row) != _membershipConfig.MembershipPorts[row].Lan2 ||
                        GetPortStateCellValue(SFP_PORT_COLUMN_NAME, row) != _membershipConfig.MembershipPorts[row].Sfp)
                    {
                        retVal = membershipTableDirty = true;
                    }
                }
                }
                else
                {
                    retVal = membershipTableDirty = true;
                }
                for (int index = 0; index < _actionComboList.Count; index++)
                {
                    // SelectedValue holds the bound item's Mode, so it can be cast straight to the
                    // handle enum.
                    if ((eIduVlanUntaggedHandle)_actionComboList[index].SelectedValue !=
                        _membershipConfig.UntaggedHandle[index])
                    {
                        retVal = untaggedHandleDirty = true;
                    }
                }
                for (int index = 0; index < _vlanIdTextList.Count; index++)
                {
                    if (_vlanIdTextList[index].Value != _membershipConfig.TagVlanId[index] ||
                        _vlanPriorityTextList[index].Value != _membershipConfig.TagPriotity[index])
                    {
                        retVal = tagParamDirty = true;
                    }
                }
                #endregion
                if(isSetRequired)
                {
                #region SetIfDirty
                if (retVal)
                {
                    StringBuilder sb = new StringBuilder();
                    if (membershipTableDirty)
                    {
                        StringBuilder bitSB = new StringBuilder();
                        // Always encodes 24 slots. Each VLAN ID takes three uppercase hex digits
                        // (100 becomes "064") and each empty slot "000", which gives 72
                        // characters. In parallel, each slot gets one decimal digit of port bits,
                        // which gives 24 characters.
                        for (int row = 0; row < 24; row++)
                        {
                            sb.Append(row < dataView.Rows.Count ? string.Format("{0:X3}", GetVlanCellValue(row)) : "000");
                            bitSB.Append(row < dataView.Rows.Count ? PortSateBitMask(GetPortStateCellValue(LAN_ONE_COLUMN_NAME, row), 
                                GetPortStateCellValue(LAN_TWO_COLUMN_NAME, row), GetPortStateCellValue(SFP_PORT_COLUMN_NAME, row)).ToString() : "0");
                        }
                        _site.SetVlanMembership(sb.ToString(),bitSB.ToString());
                        sb.Clear();
                    }
                    if (untaggedHandleDirty)
                    {
                        // For example, handles 0, 2, 0 become "0|2|0|", with a trailing separator
                        // after the last port.
                        _actionComboList.ForEach(a => sb.Append((int)a.SelectedValue).Append(PIPE));
                        _site.SetVlanUntaggedHandle(sb.ToString());
                        sb.Clear();
                    }
                    if (tagParamDirty)
                    {
                        // Tag parameters are sent only if at least one port is set to add a VLAN
                        // tag.
                        if (_actionComboList.Any(a => (eIduVlanUntaggedHandle)a.SelectedValue == eIduVlanUntaggedHandle.IDUVLAN_HANDLE_ADD_VLAN_TAG))
                        {
                            for (int paramIndex = 0; paramIndex < _vlanIdTextList.Count; paramIndex++)
                            {
                                // Packs ID and priority into one number, ID times 10 plus
                                // priority. For example, ID 100 with priority 3 gives 1003; this
                                // works because priority stays within 0..6.
                                sb.Append(_vlanIdTextList[paramIndex].Value * 10 + _vlanPriorityTextList[paramIndex].Value)
                                    .Append(PIPE);
                            }
                            _site.SetVlanMembershipTagParams(sb.ToString());
                            sb.Clear();
                        }
                    }
                    // All changed groups are staged on the site first and committed together by
                    // this call.
                    return _site.setObjData();
                }
                #endregion
                }
                return retVal;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }
        /// <summary>
        /// Same comparison as IsVlanDirty, but it also writes any changes to the site.
        /// </summary>
        public bool SetDirtyAttrebutes()
        {
            return IsVlanDirty(true);
        }
        /// <summary>
        /// Only stored here. It takes effect the next time UpdateInternalData runs
        /// ApplyReadOnlyMode.
        /// </summary>
        public bool ReadOnlyMode 
        {
            set { _isReadOnlyMode = value; } 
        }
        #endregion
        #region Private Methods
        private void InitView()
        {
            // Column names are set again here because GetPortStateCellValue and GetVlanCellValue
            // look up cells by these names.
            clmnVlanId.Name = VLAN_ID_COLUMN_NAME;
            clmnLanOne.Name = LAN_ONE_COLUMN_NAME;
            clmnLanTwo.Name = LAN_TWO_COLUMN_NAME;
            clmnSfpPort.Name = SFP_PORT_COLUMN_NAME;

            // LAN1 needs at least one LAN port, LAN2 at least two, and SFP at least one SFP port.
            _LanOneSupported = _site.SiteConfig.NumOfLanPorts > 0;
            _LanTwoSupported = _site.SiteConfig.NumOfLanPorts > 1;
            _SfpPortSupported = _site.NumOfSfpPorts > 0;
            _supportedInterfacesList = new List<bool>(){_LanOneSupported, _LanTwoSupported, _SfpPortSupported};

            dataView.Columns[SFP_PORT_CELL_IND].Visible = _SfpPortSupported;
            // Index 2 is the LAN2 checkbox column.
            dataView.Columns[2].Visible = _LanTwoSupported;

            // Each unsupported port loses its whole table-panel row of four panels, one row from
            // RowCount and PORT_ROW_HIGHT pixels of height. Its controls still exist and stay in
            // the parallel lists.
            if (!_SfpPortSupported)
            {
                m_tablePanel.Controls.Remove(pnlSfpPortLabel);
                m_tablePanel.Controls.Remove(pnlSfpPortAction);
                m_tablePanel.Controls.Remove(pnlSfpPortVlanID);
                m_tablePanel.Controls.Remove(pnlSfpPortVlanPrior);
                m_tablePanel.RowCount -= 1;
                m_tablePanel.Height -= PORT_ROW_HIGHT;
            }
            if(!_LanTwoSupported)
            {
                m_tablePanel.Controls.Remove(pnlLanTwoLabel);
                m_tablePanel.Controls.Remove(pnlLanTwoAction);
                m_tablePanel.Controls.Remove(pnlLanTwoVlanID);
                m_tablePanel.Controls.Remove(pnlLanTwoVlanPrior);
                m_tablePanel.RowCount -= 1;
                m_tablePanel.Height -= PORT_ROW_HIGHT;
            }
            if (!_LanOneSupported)
            {
                m_tablePanel.Controls.Remove(pnlLanOneLabel);
                m_tablePanel.Controls.Remove(pnlLanOneAction);
                m_tablePanel.Controls.Remove(pnlLanOneVlanID);
                m_tablePanel.Controls.Remove(pnlLanOneVlanPrior);
                m_tablePanel.RowCount -= 1;
                m_tablePanel.Height -= PORT_ROW_HIGHT;
            }

        }

        private void InitControlsData()
        {
            // The order of each list sets the port index used everywhere else: 0 = LAN1, 1 = LAN2,
            // 2 = SFP.
            _actionComboList = new List<ComboBox>() { cmbLanOne, cmbLanTwo, cmbSfpPort };
            _vlanIdTextList = new List<NumericalTextBox>() { txtVlanIdLanOne, txtVlanIdLanTwo, txtVlanIdSfpPort };
            _vlanPriorityTextList = new List<NumericalTextBox>() { txtVlanPriorLanOne, txtVlanPriorLanTwo, txtVlanPriorSfpPort };
            _vlanIdLabelList = new List<Label>() { lblLanOneId, lblLanTwoId, lblSfpPortId };
            _vlanPriorityLabelList = new List<Label>() { lblLanOnePrior, lblLanTwoPrior, lblSfpPortPrior };
            _actionComboList.ForEach(delegate(ComboBox a)
            {
                // Each combo shows DisplayValue and returns Mode as SelectedValue, which the rest
                // of the class casts to eIduVlanUntaggedHandle.
                a.DisplayMember = "DisplayValue";
                a.ValueMember = "Mode";
                a.DataSource = ActionPortItem.PortStatesList;
            });

            DataGridViewTextBoxColumn vlanIdCellTemp = dataView.Columns[0] as DataGridViewTextBoxColumn;
            if(vlanIdCellTemp != null)
            {
                // Limits typed VLAN IDs to four characters, enough for the maximum of 4094.
                vlanIdCellTemp.MaxInputLength = 4;
            }
            dataView.EditingControlShowing += dataViewEditingControlShowingHandler;
        }
        /// <summary>
        /// Enables the tag ID and priority boxes only for the "add VLAN tag" action. Stored
        /// non-zero values are copied in, and other actions clear and disable the boxes. It reads
        /// _membershipConfig, so any failure, such as no config loaded yet, is caught and logged.
        /// </summary>
        private void UpdateComboState(ComboBox cmb, int ind)
        {
            try
            {
                if ((eIduVlanUntaggedHandle)cmb.SelectedValue == eIduVlanUntaggedHandle.IDUVLAN_HANDLE_ADD_VLAN_TAG)
                {
                    _vlanIdTextList[ind].Enabled = true;
                    _vlanPriorityTextList[ind].Enabled = true;
                    if(_membershipConfig.TagVlanId[ind] != 0)
                    {
                       _vlanIdTextList[ind].Value = _membershipConfig.TagVlanId[ind];
                    }
                    if(_membershipConfig.TagPriotity[ind] != 0)
                    {
                        _vlanPriorityTextList[ind].Value = _membershipConfig.TagPriotity[ind];
                    }
                }
                else
                {
                    _vlanIdTextList[ind].Enabled = false;
                    _vlanPriorityTextList[ind].Enabled = false;
                    // Clearing the text makes an unused port's tag fields read as empty;
                    // IsDataValid checks these fields only when the action adds a tag.
                    _vlanIdTextList[ind].Text = string.Empty;
                    _vlanPriorityTextList[ind].Text = string.Empty;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Reads the capacity from the config, so it depends on UpdateInternalData having set
        /// _membershipConfig.
        /// </summary>
        private void UpdteVlanCountLable()
        {            
            lblNumOfConfig.Text = string.Format(CONFIGURED_NUMBER, dataView.Rows.Count, _membershipConfig.MembershipPorts.Count);
        }

        /// <summary>
        /// Rows, combos and tag boxes follow the read-only flag. The Add buttons are only ever
        /// disabled here and are never re-enabled, which leaves that to the row-count handlers.
        /// </summary>
        private void ApplyReadOnlyMode()
        {
            dataView.Rows.OfType<DataGridViewRow>().ForEach(a => a.ReadOnly = _isReadOnlyMode);
            dataView.AllowUserToDeleteRows = false;

            _actionComboList.ForEach(a => a.Enabled = !_isReadOnlyMode);
            _vlanIdTextList.ForEach(a => a.ReadOnly = _isReadOnlyMode);
            _vlanPriorityTextList.ForEach(a => a.ReadOnly = _isReadOnlyMode);
            if (_isReadOnlyMode)
            {
                btnAdd.Enabled = btnAddRange.Enabled = !_isReadOnlyMode;
            }
            ContextMenuMembership.Enabled = !_isReadOnlyMode;
        }
        #endregion
        #region Utillity Methods
        /// <summary>
        /// Parses a checkbox cell's string, such as "True", as a bool. Empty or unparseable text
        /// gives false, and a null cell value raises an exception that is logged, also giving
        /// false.
        /// </summary>
        private bool GetPortStateCellValue(string cellName, int ind)
        {
            bool retVal = false;
            try
            {
                string memberVal = dataView.Rows[ind].Cells[cellName].Value.ToString();
                if (!string.IsNullOrEmpty(memberVal))
                {
                    bool.TryParse(memberVal, out retVal);
                }
                return retVal;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return retVal;
            }
        }
        /// <summary>
        /// Returns 0 for a null, empty or non-numeric VLAN cell; callers treat 0 as no VLAN.
        /// </summary>
        private int GetVlanCellValue(int ind)
        {
            if (dataView.Rows[ind].Cells[VLAN_ID_COLUMN_NAME].Value == null)
            {
                return 0;
            }
            if (string.IsNullOrEmpty(dataView.Rows[ind].Cells[VLAN_ID_COLUMN_NAME].Value.ToString()))
            {
                return 0;
            }
            int retVal;
            if(int.TryParse(dataView.Rows[ind].Cells[VLAN_ID_COLUMN_NAME].Value.ToString(), out retVal))
            {
                return retVal;
            }
            return 0;
        }

        /// <summary>
        /// Packs three port flags into bits: first is bit 0, second bit 1, third bit 2. For
        /// example, LAN1 and SFP set with LAN2 clear gives 0b101 = 5.
        /// </summary>
        private static int PortSateBitMask(bool first, bool second, bool third)
        {
            int maskRes = 0;
            if(third)
            {
                maskRes += 1;
            }
            maskRes <<= 1;
            if (second)
            {
                maskRes += 1;
            }
            maskRes <<= 1;
            if (first)
            {
                maskRes += 1;
            }
            return maskRes;
        }
        #region Validation Presentor Methods
        /// <summary>
        /// 0 counts as in range here, meaning unset; otherwise the valid IDs are 2..4094, so 1 is
        /// rejected.
        /// </summary>
        private bool IsVlanIdOutOfRange(int val)
        {
            return val != 0 && (val < 2 || val > 4094);
        }
        /// <summary>
        /// Valid priorities are 0..6, matching the clamp in VlanPriorityValueChangedHandler.
        /// </summary>
        private bool IsVlanPriorityOutOfRange(int val)
        {
            return val < 0 || val > 6;
        }
        #endregion
        #endregion
        #region IVlanPresentor Implementations
        public bool IsErrorOnPage 
        {
            get { return !IsDataValid(); }
        }
        private bool IsDataValid()
        {
            // Marks every empty VLAN cell first, so that the count below includes those cells
            // along with errors left by the cell-change handler.
            dataView.Rows.OfType<DataGridViewRow>()
                .Where(a => a.Cells[VLAN_ID_COLUMN_NAME].Value == null ||
                    string.IsNullOrEmpty(a.Cells[VLAN_ID_COLUMN_NAME].Value.ToString())).
                        ForEach(a => a.Cells[VLAN_ID_COLUMN_NAME].ErrorText = FIELD_CANNOT_BE_EMPTY);
            int errorCount = dataView.Rows.OfType<DataGridViewRow>().Where(a => !string.IsNullOrEmpty(a.Cells[VLAN_ID_COLUMN_NAME].ErrorText)).Count();
            if (errorCount > 0)
            {
                return false;
            }
            // Clears the earlier label errors so that only the first failure found below is shown.
            _vlanPriorityLabelList.ForEach(a => errorProvider.SetError(a, string.Empty));
            _vlanIdLabelList.ForEach(a => errorProvider.SetError(a, string.Empty));

            // Checks only supported ports set to add a tag. Checks run in order: ID empty, ID
            // range, priority empty, priority range, then membership. The first failure sets one
            // label error and returns false.
            for (int ind = 0; ind < _supportedInterfacesList.Count; ind++ )
            {
                if(_supportedInterfacesList[ind] && (eIduVlanUntaggedHandle)_actionComboList[ind].SelectedValue == eIduVlanUntaggedHandle.IDUVLAN_HANDLE_ADD_VLAN_TAG)
                {
                    if (string.IsNullOrEmpty(_vlanIdTextList[ind].Text))
                    {
                        errorProvider.SetError(_vlanIdLabelList[ind], FIELD_CANNOT_BE_EMPTY);
                        return false; 
                    }
                    if (IsVlanIdOutOfRange((int)_vlanIdTextList[ind].Value))
                    {
                        errorProvider.SetError(_vlanIdLabelList[ind], GlobalConsts.IduVlanIdRangeText);
                        return false;
                    }
                    if (string.IsNullOrEmpty(_vlanPriorityTextList[ind].Text))
                    {
                        errorProvider.SetError(_vlanPriorityLabelList[ind], FIELD_CANNOT_BE_EMPTY); 
                        return false;
                    }
                    if (IsVlanPriorityOutOfRange((int)_vlanPriorityTextList[ind].Value))
                    {
                        errorProvider.SetError(_vlanPriorityLabelList[ind], GlobalConsts.IduVlanPriorityRangeText);
                        return false;
                    }
                    //Checks is Vlan Id is in Membership List
                    if(_vlanIdTextList[ind].Value != 0)
                    {
                        // The tag VLAN must also appear as a row in the membership grid.
                        if(!VlanIdList.Contains((int)_vlanIdTextList[ind].Value))
                        {
                            errorProvider.SetError(_vlanIdLabelList[ind], VLAN_ID_IS_NOT_IN_MEMBERSHIP);
                            return false;
                        }
                        //Checks if port and Vlan Id is in membershipTable
                        try
                        {
                            // The row with the tag VLAN must have this port's checkbox, at column
                            // ind + 1, checked. A parse or null failure on any row is logged and
                            // this check is skipped, so the page still counts as valid.
                            if(dataView.Rows.OfType<DataGridViewRow>().Any(a=>
                                int.Parse(a.Cells[VLAN_ID_COLUMN_NAME].Value.ToString()) == _vlanIdTextList[ind].Value))
                            {
                                if(dataView.Rows.OfType<DataGridViewRow>().
                                   First(a =>
                                int.Parse(a.Cells[VLAN_ID_COLUMN_NAME].Value.ToString()) == _vlanIdTextList[ind].Value).Cells[ind + 1].Value.ToString().Equals(false.ToString()))
                                {
                                    errorProvider.SetError(_vlanIdLabelList[ind], PORT_IS_NOT_IN_MEMBERSHIP);
                                    return false;
                                }
                            }
                        }
                        catch (Exception ex)
                        {
                            ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                        }
                    }
                }
            }
            return true;
        }
        #endregion
        /// <summary>
        /// Copies the selected rows into a list before removing them, so the live collection is not
        /// changed while it is being scanned. Each removal fires dataViewRowsRemovedHandler.
        /// </summary>
        private void removeItemToolStripMenuItemClickHandler(object sender, EventArgs e)
        {
            if (dataView.Rows.OfType<DataGridViewRow>().Any(a => a.Selected))
            {
                List<DataGridViewRow> tmpRowsList = dataView.Rows.OfType<DataGridViewRow>().Where(a => a.Selected).ToList();
                for (int ind = 0; ind < tmpRowsList.Count(); ind++)
                {
                    dataView.Rows.Remove(tmpRowsList[ind]);
                }
            }
        }
    }
}
