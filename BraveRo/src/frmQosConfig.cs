/*
 * Edits the Ethernet QoS settings of one site in a dialog. Each queue (real time, near real time,
 * controlled load, best effort) has an enable checkbox, a weight percentage, a priority range and
 * a maximum information rate. The constructor picks the local or remote site reflector, subscribes
 * to its QoS model and raises a request for QoS data. The form ignores its own control events
 * (m_isLoaded false) until QoSDataUpdated arrives and UpdateQoSData fills the table. Per-queue
 * controls are reached through m_tableControls, keyed by queue, with table rows offset by one for
 * the header. On OK the values are validated, optionally copied in full to the opposite site, and
 * the changed ones are written to this site before setObjData sends them.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxBusinessLogic;
using WmuxMVCInterfaces;

namespace BraveRo
{
    public partial class frmQosConfig : FormEx
    {
        /// <summary>
        /// Table column indices. Column 0 holds the queue checkboxes and column 1 the queue names,
        /// so eWeight - 2 is used throughout to reach the checkbox column.
        /// </summary>
        private enum eColumns
        {
            eWeight = 2,
            ePriority,
            eMir
        }

        /// <summary>
        /// Top of the priority scale per mode: 802.1p priorities run 0..7 and DSCP values 0..63.
        /// Validation requires the checked queues to cover exactly that range, from the top down to
        /// 0.
        /// </summary>
        private const int MAX_VLAN_PRIORITY = 7;
        private const int MAX_DIFFSERV_PRIORITY = 63;
        private const int DISABLED_PRIORITY = -1;
        /// <summary>
        /// Weights are percentages, and the checked queues together may not exceed 100.
        /// </summary>
        private const int MAX_QUEUE_WEIGHT = 100;

        /// <summary>
        /// Reflector of the site being edited. Its QoS model supplies every loaded value, and
        /// SetConfiguration writes changes to it.
        /// </summary>
        private CODUSiteReflection2000 m_oduReflector;
        /// <summary>
        /// Reflector of the other end of the link. It is written only when the user agrees to apply
        /// the settings to both sites.
        /// </summary>
        private CODUSiteReflection2000 m_oduReflectorOpposite;
        private IQoSDataModel m_qosModel;
        /// <summary>
        /// For each queue, the five controls of its table row in fixed slots: 0 weight, 1 low
        /// priority, 2 high priority, 3 MIR drop-down, 4 manual MIR. Filled by InitTableControls.
        /// </summary>
        private Dictionary<GlobalConsts.eQoSQueues, List<Control>> m_tableControls;
        /// <summary>
        /// Highest MIR offered: the site's Ethernet information rate, or MaxMir when that rate is
        /// 0. It becomes the top preset in each drop-down and the manual box's maximum.
        /// </summary>
        private int m_mirCielingValue;
        /// <summary>
        /// False until the first UpdateQoSData finishes, and again while a mode change rebuilds the
        /// table. While false, the event handlers ignore value changes made by code.
        /// </summary>
        private bool m_isLoaded;

        #region Constructor

        public frmQosConfig(GlobalConsts.eCommunityType p_community, bool isReadOnly)
        {
            InitializeComponent();
            UIMethods.ApplyCultureToForm(this);
            this.cbxQosMode.DisplayMember = "DisplayValue";
            this.cbxQosMode.ValueMember = "Mode";
            this.cbxQosMode.DataSource = SQosMode.QoSModeList;
            // Without a link manager no reflector or model is bound and no data request goes out,
            // so the table is never filled and the handlers stay inert.
            if (Link.LinkManager != null)
            {
                if (p_community == GlobalConsts.eCommunityType.LOCAL)
                {
                    this.m_oduReflector = (CODUSiteReflection2000)Link.LocalSiteReflector;
                    this.m_oduReflectorOpposite = (CODUSiteReflection2000)Link.RemoteSiteReflector;
                    this.Text += " - " + Link.LocalSiteReflector.Name;

                }
                else
                {
                    this.m_oduReflector = (CODUSiteReflection2000)Link.RemoteSiteReflector;
                    this.m_oduReflectorOpposite = (CODUSiteReflection2000)Link.LocalSiteReflector;
                    this.Text += " - " + Link.RemoteSiteReflector.Name;
                }

                // The model is captured once here; UpdateQoSData reloads weights, priorities and
                // MIRs from it on every update.
                this.m_qosModel = this.m_oduReflector.QoSDataModel;
                if (this.m_oduReflector.MaxEthInfoRate == 0)
                {
                    this.m_mirCielingValue = m_oduReflector.MaxMir;
                }
                else
                {
                    this.m_mirCielingValue = m_oduReflector.MaxEthInfoRate;
                }

                // The reply is handled through QoSDataUpdated, whose handler uses m_tableControls,
                // so both are set up before the request goes out.
                this.AddEvents();
                this.InitTableControls();
                Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.oduGetQosData, null, p_community);
            }
            // Applied after the setup above; it disables the input controls but leaves Cancel
            // usable.
            if (isReadOnly)
            {
                this.SetReadOnlyMode();
            }
        }

        /// <summary>
        /// Links the model's update event and the reflector's failure event to this form;
        /// RemoveEvents, called from Dispose, detaches both.
        /// </summary>
        private void AddEvents()
        {
            if (m_qosModel != null)
            {
                this.m_qosModel.QoSDataUpdated += m_qosModel_QoSDataUpdated;
                this.m_oduReflector.FailedGetData += m_oduReflector_FailedGetData;
            }
        }

        private void RemoveEvents()
        {
            if (m_qosModel != null)
            {
                this.m_qosModel.QoSDataUpdated -= m_qosModel_QoSDataUpdated;
                this.m_oduReflector.FailedGetData -= m_oduReflector_FailedGetData;
            }
        }

        #endregion

        
        /*
         *  Set the controls in the form to read-only mode,
         *  used in case view configuration only was chosen by the user
         *  instead of edit configuration
         */
        private void SetReadOnlyMode()
        {
            UIMethods.DisableControls(this, typeof(CCheckBox));
            UIMethods.DisableControls(this, typeof(CNumericUpDown));
            UIMethods.DisableControls(this, typeof(NumericalTextBox));
            UIMethods.DisableControls(this, typeof(CComboBox));
            // With OK disabled, nothing can be sent from a read-only view.
            this.btnOK.Enabled = false;
        }

        /// <summary>
        /// Fills the whole form from m_qosModel on each QoSDataUpdated and ends by setting
        /// m_isLoaded, which arms the event handlers.
        /// </summary>
        private void UpdateQoSData()
        {
            this.cbxQosMode.SelectedValue = this.m_qosModel.Mode;
            // A mode missing from the bound list leaves SelectedValue null, in which case the
            // first entry is used.
            if (this.cbxQosMode.SelectedValue == null)
            {
                this.cbxQosMode.SelectedIndex = 0;
            }

            // Records the loaded text via updateInitialValue; btnOK_Click and SetConfiguration
            // decide what to send from IsDirty.
            this.cbxQosMode.updateInitialValue(this.cbxQosMode.Text);

            // A model limit below 100 on the real-time weights is announced through the notify
            // icon's tooltip. ValidateConfiguration enforces it on RT plus NRT.
            if (m_qosModel.MaxRtWeight < MAX_QUEUE_WEIGHT)
            {
                this.lblRtWeightNotify.TooltipText = string.Format(GlobalResource.qosRealTimeQueuesWeightsMsg, m_qosModel.MaxRtWeight);
                this.lblRtWeightNotify.Visible = true;
                this.lblRtWeightNotify.AddTooltipEvent();
            }

            if (m_qosModel.Mode != GlobalConsts.eQoSMode.eNone)
            {
                this.lblPriorityHeader.Text = string.Format(GlobalResource.qosTableHeaderPriority, cbxQosMode.Text);
                InitWeights();
                InitPrioritiesValues(m_qosModel.Mode,true);
                InitMirValues();
            }
            else
            {
                // In mode None the weights are still loaded, and then each row is disabled, which
                // zeroes its weight, blanks its priorities and hides its MIR controls.
                this.lblPriorityHeader.Text = string.Format(GlobalResource.qosTableHeaderPriority, GlobalResource.qosTableHeaderQueue);
                this.tblQosConfig.Enabled = false;
                InitWeights();
                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    EnableDisableQueue((int)tempQueue + 1, false, false);
                }
                this.lblRtWeightNotify.Visible = false;
            }

            this.m_isLoaded = true;
        }

        /// <summary>
        /// Copies the four weights from the model's weight array, indexed by queue, and records
        /// each as its control's initial value. An exception is only logged, so the boxes after the
        /// failing one keep their previous values.
        /// </summary>
        private void InitWeights()
        {
            try
            {
                this.nudWeightRt.Value = (decimal)m_qosModel.QoSData[GlobalConsts.eQoSDataArrays.eWeight][(int)GlobalConsts.eQoSQueues.eRT];
                this.nudWeightRt.UpdateInitialValue(this.nudWeightRt.Value);
                this.nudWeightNRt.Value = (decimal)m_qosModel.QoSData[GlobalConsts.eQoSDataArrays.eWeight][(int)GlobalConsts.eQoSQueues.eNRT];
                this.nudWeightNRt.UpdateInitialValue(this.nudWeightNRt.Value);
                this.nudWeightCl.Value = (decimal)m_qosModel.QoSData[GlobalConsts.eQoSDataArrays.eWeight][(int)GlobalConsts.eQoSQueues.eCL];
                this.nudWeightCl.UpdateInitialValue(this.nudWeightCl.Value);
                this.nudWeightBe.Value = (decimal)m_qosModel.QoSData[GlobalConsts.eQoSDataArrays.eWeight][(int)GlobalConsts.eQoSQueues.eBE];
                this.nudWeightBe.UpdateInitialValue(this.nudWeightBe.Value);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        // Init the 4 queue priorities
        private void InitPrioritiesValues(GlobalConsts.eQoSMode p_mode, bool p_firstTime)
        {
            try
            {
                GlobalConsts.eQoSDataArrays tempArray;
                int maxValue;
                // -1 means no earlier queue has supplied a low bound yet, so the first checked
                // queue gets the mode's top value as its high bound.
                int lowValuePrev = -1;
                if (p_mode == GlobalConsts.eQoSMode.eVlan)
                {
                    tempArray = GlobalConsts.eQoSDataArrays.eVlanPriority;
                    maxValue = MAX_VLAN_PRIORITY;
                }
                else
                {
                    tempArray = GlobalConsts.eQoSDataArrays.eDiffservDscpRange;
                    maxValue = MAX_DIFFSERV_PRIORITY;
                }

                // Queues are filled from highest to lowest class, and lowValuePrev carries each
                // low bound into the next call. Example: VLAN lows 6, 4, 1, 0 give ranges 7-6,
                // 5-4, 3-1 and 0-0.
                this.InitQueuePriority(tempArray, (int)GlobalConsts.eQoSQueues.eRT, maxValue, ref lowValuePrev, this.ntxtPriorityLowRt, this.ntxtPriorityHighRt, this.chkRt, false, p_firstTime);
                this.InitQueuePriority(tempArray, (int)GlobalConsts.eQoSQueues.eNRT, maxValue, ref lowValuePrev, this.ntxtPriorityLowNRt, this.ntxtPriorityHighNRt, this.chkNRt, this.chkRt.Checked, p_firstTime);
                this.InitQueuePriority(tempArray, (int)GlobalConsts.eQoSQueues.eCL, maxValue, ref lowValuePrev, this.ntxtPriorityLowCl, this.ntxtPriorityHighCl, this.chkCl, this.chkNRt.Checked, p_firstTime);
                this.InitQueuePriority(tempArray, (int)GlobalConsts.eQoSQueues.eBE, maxValue, ref lowValuePrev, this.ntxtPriorityLowBe, this.ntxtPriorityHighBe, this.chkBe, this.chkCl.Checked, p_firstTime);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
          
        /// <summary>
        /// Sets one row's range from the model. A queue with a negative low bound in the array is
        /// skipped without touching p_lowValuePrev, so the next queue's high continues from the
        /// last queue that had a bound.
        /// </summary>
        private void InitQueuePriority(GlobalConsts.eQoSDataArrays p_array, int p_queueIndex, int p_maxPriorityValue, ref int p_lowValuePrev, NumericalTextBox p_txtLow, NumericalTextBox p_txtHigh, CCheckBox p_chkCurrent, bool p_prevIsChecked, bool p_firstTime)
        {
            int currentLowValue = m_qosModel.QoSData[p_array][p_queueIndex];
            if (currentLowValue >= 0)
            {
                p_txtLow.Value = currentLowValue;
                // Taken whenever the previous low is positive, whatever check state is passed in.
                // A previous low of 0, or no previous low at all, gives the top value.
                if ((p_prevIsChecked && p_lowValuePrev > 0) || p_lowValuePrev > 0)
                {
                    p_txtHigh.Value = p_lowValuePrev - 1;
                }
                else
                {
                    p_txtHigh.Value = p_maxPriorityValue;
                }
                p_lowValuePrev = currentLowValue;
                // Only on first load or a mode change does the stored data decide the checkbox; on
                // later calls the user's check state is kept.
                if (p_firstTime)
                {
                    p_chkCurrent.Checked = true;
                }
            }
            else if (p_firstTime)
            {
                // The row is found from the panel holding the low box, which sits in row queue
                // index plus one.
                this.EnableDisableQueue(this.tblQosConfig.GetRow(p_txtLow.Parent), false, false);
                p_chkCurrent.Checked = false;
            }

            // Unchecked rows show empty boxes even when the model still holds numbers for them.
            if (!p_chkCurrent.Checked)
            {
                p_txtLow.Text = string.Empty;
                p_txtHigh.Text = string.Empty;
            }

            // Sets the baselines for change detection: the check state and the low text. Only low
            // bounds are ever sent, by SetConfiguration and SetConfigurationToOppositeSite.
            if (p_firstTime)
            {
                p_chkCurrent.UpdateInitialValue(p_chkCurrent.Checked);
                p_txtLow.UpdateInitialValue(p_txtLow.Text);
            }
        }

        /// <summary>
        /// For each queue, shows the drop-down of checked rows and rebuilds its item list from
        /// scratch (p_init true) before selecting the model's rate.
        /// </summary>
        private void InitMirValues()
        {
            try
            {
                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    if (((CCheckBox)this.tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)tempQueue + 1)).Checked)
                    {
                        ((CComboBox)this.m_tableControls[tempQueue][3]).Visible = true;
                    }
                    this.InitQueueMir(tempQueue, true);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Selects the drop-down entry matching the model's MIR for the queue. The list is built
        /// first when p_init is set or when it is still empty.
        /// </summary>
        private void InitQueueMir(GlobalConsts.eQoSQueues p_queueName, bool p_init)
        {
            int currentMIRValue = 0;
            int currentCbxRtIndex = 0;
            CComboBox tempComboBox = (CComboBox)m_tableControls[p_queueName][3];
            CNumericUpDown tempNumeric = (CNumericUpDown)m_tableControls[p_queueName][4];
            if (p_init || tempComboBox.Items.Count == 0)
            {
                // Preset rates start at 4096 and double. With a ceiling of 20000 the list is: not
                // limited, 20000, 16384, 8192, 4096, Manual. With a ceiling of exactly 4096 only
                // not limited, 4096 and Manual remain; below 4096 only not limited and Manual.
                int bestEffortStartValue = 4096;

                ArrayList mirValuesForCbxDataSource = new ArrayList();
                var Rt10Values = new List<int>();

                mirValuesForCbxDataSource.Add(GlobalConsts.MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY);
                if (m_mirCielingValue >= bestEffortStartValue)
                {
                    mirValuesForCbxDataSource.Add(m_mirCielingValue);

                    for (int val = bestEffortStartValue; val < m_mirCielingValue; val *= 2)
                    {
                        Rt10Values.Add(val);
                    }

                    if (Rt10Values.Count > 0)
                    {
                        // The loop yields ascending values; reversing puts the larger presets
                        // first, right after the ceiling.
                        Rt10Values.Reverse();
                        mirValuesForCbxDataSource.AddRange(Rt10Values);
                    }
                }

                mirValuesForCbxDataSource.Add(GlobalConsts.MANUAL_STR);

                tempComboBox.Items.Clear();
                tempComboBox.Items.AddRange(mirValuesForCbxDataSource.ToArray());
                tempComboBox.SelectedIndex = 0;

                // Manual entry spans 256 up to the ceiling in steps of 1.
                tempNumeric.Minimum = 256;
                tempNumeric.Maximum = m_mirCielingValue;
                tempNumeric.Increment = 1;
            }

            currentMIRValue = m_qosModel.QoSData[GlobalConsts.eQoSDataArrays.eMir][(int)p_queueName];
            // if 0 will be set that Best Effort value
            if (currentMIRValue == 0)
            {
                currentCbxRtIndex = tempComboBox.Items.IndexOf(GlobalConsts.MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY);
            }
            else if (!tempComboBox.Items.Contains(currentMIRValue))// set manual MIR value
            {
                // Items are boxed ints, so Contains and IndexOf match by integer value. Any
                // nonzero rate not among the presets is shown as Manual, with the numeric box
                // visible.
                currentCbxRtIndex = tempComboBox.Items.IndexOf(GlobalConsts.MANUAL_STR);
                tempNumeric.Visible = true;
            }
            else// set existing value
            {
                currentCbxRtIndex = tempComboBox.Items.IndexOf(currentMIRValue);
            }
            
            // Falls back to the first item when the looked-up entry is absent from the list.
            if (currentCbxRtIndex < 0)
            {
                currentCbxRtIndex = 0;
            }

            // When m_isLoaded is set, this also fires cbxMir_SelectedIndexChanged, which sets the
            // manual box's visibility from the new selection.
            tempComboBox.SelectedIndex = currentCbxRtIndex;
            tempComboBox.updateInitialValue(tempComboBox.Text);
            // The manual box always receives the model value, clamped, even when a preset is
            // selected.
            UpdateMIRSpecificValue(currentMIRValue, tempNumeric);
        }

        /// <summary>
        /// Clamps the value into the box's Minimum..Maximum before assigning, since NumericUpDown
        /// throws on out-of-range values. Example: a MIR of 0 (not limited) becomes 256, and 150000
        /// with a ceiling of 100000 becomes 100000.
        /// </summary>
        private void UpdateMIRSpecificValue(int p_MIRValue, CNumericUpDown p_nudManualMir)
        {
            try
            {
                if (p_MIRValue < p_nudManualMir.Minimum)
                {
                    p_nudManualMir.Value = p_nudManualMir.Minimum;
                }
                else if (p_MIRValue > p_nudManualMir.Maximum)
                {
                    p_nudManualMir.Value = p_nudManualMir.Maximum;
                }
                else
                {
                    p_nudManualMir.Value = p_MIRValue;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// p_index is the table row, one more than the queue value, which is why every lookup uses
        /// p_index - 1.
        /// </summary>
        private void EnableDisableQueue(int p_index, bool p_enable, bool p_onCheckChanged)
        {
            // eControls: eWeight = 0, ePriorityLow, ePriorityHigh, eMirqueDropDown, eMirmanual 
            this.tblQosConfig.GetControlFromPosition((int)eColumns.eWeight, p_index).Enabled = p_enable;
            // The priority and MIR cells are panels, so enabling or disabling them switches both
            // boxes inside each.
            this.tblQosConfig.GetControlFromPosition((int)eColumns.ePriority, p_index).Enabled = p_enable;
            this.tblQosConfig.GetControlFromPosition((int)eColumns.eMir, p_index).Enabled = p_enable;
            // Disabling wipes the row's entries: weight 0, empty priority boxes and hidden MIR
            // controls. The weight change also runs nudWeight_ValueChanged.
            if (!p_enable) // disable
            {
                ((CNumericUpDown)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][0]).Value = 0;
                ((NumericalTextBox)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][1]).Text = string.Empty;
                ((NumericalTextBox)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][2]).Text = string.Empty;
                ((CComboBox)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][3]).Visible = false;
                ((CNumericUpDown)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][4]).Visible = false;
            }
            else // enable
            {
                ((CNumericUpDown)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][0]).Value = m_qosModel.QoSData[GlobalConsts.eQoSDataArrays.eWeight][p_index - 1];
                // On a user check, all ranges are recomputed without overwriting check states, so
                // the high bounds take the newly enabled row into account.
                if (p_onCheckChanged)
                {
                    InitPrioritiesValues((GlobalConsts.eQoSMode)cbxQosMode.SelectedValue, false);
                }
                ((CComboBox)m_tableControls[(GlobalConsts.eQoSQueues)(p_index - 1)][3]).Visible = true;
                // p_init false keeps an existing item list and only reselects from the model
                // value.
                this.InitQueueMir((GlobalConsts.eQoSQueues)(p_index - 1), false);
            }
        }

        /// <summary>
        /// Builds m_tableControls from the table's cells. Rows after the header hold the queues,
        /// and columns 3 and 4 hold the priority and MIR panels. Panel children are matched by
        /// exact type, which skips the dash labels. They are added in panel order: low then high,
        /// drop-down then manual box.
        /// </summary>
        private void InitTableControls()
        {
            int cellIndex;
            this.m_tableControls = new Dictionary<GlobalConsts.eQoSQueues, List<Control>>(4);
            List<Control> tempList;
            // One row per queue, starting just below the header row; the row minus one is cast
            // back to the queue key.
            for (int row = (int)GlobalConsts.eQoSQueues.eRT+1 ; row < (int)GlobalConsts.eQoSQueues.eBE+2; row++)
            {
                tempList = new List<Control>(5);
                tempList.Add(this.tblQosConfig.GetControlFromPosition((int)GlobalConsts.eQoSQueues.eRT+2, row));
                cellIndex = (int)eColumns.ePriority;
                foreach(Control ctr in this.tblQosConfig.GetControlFromPosition(cellIndex,row).Controls)
                {
                    if (ctr.GetType() == typeof(NumericalTextBox))
                    {
                        tempList.Add(ctr);
                    }
                }
                cellIndex = (int)eColumns.eMir;
                foreach (Control ctr in this.tblQosConfig.GetControlFromPosition(cellIndex, row).Controls)
                {
                    if (ctr.GetType() == typeof(CComboBox))
                    {
                        tempList.Add(ctr);
                    }
                    if (ctr.GetType()== typeof(CNumericUpDown)) 
                    {
                        tempList.Add(ctr);
                    }
                }
                if (tempList.Count > 0)
                {
                    this.m_tableControls.Add((GlobalConsts.eQoSQueues)(row-1), tempList);
                }
            }
        }

        /// <summary>
        /// Returns the MIR to send: 0 for not limited, a preset or manual rate, or -1 when nothing
        /// should be sent (no change, hidden manual box, or an exception). With p_checkDirty true,
        /// an unchanged drop-down yields only a changed manual value; with it false, the current
        /// selection is always resolved. Example: the drop-down on 8192 with p_checkDirty false
        /// gives 8192.
        /// </summary>
        private int GetMIRDesiredValue(CComboBox cbxMir, CNumericUpDown nudManualMir, bool p_checkDirty)
        {
            try
            {
                if (!cbxMir.IsDirty && p_checkDirty)
                {
                    // manual check
                    if (nudManualMir.Visible)
                    {
                        if (nudManualMir.IsDirty || !p_checkDirty)
                        {
                            return Convert.ToInt32(nudManualMir.Value);
                        }
                    }
                    return -1;
                }
                else // special case of value changed to:  Other 
                {
                    // When Manual is chosen and p_checkDirty is true, the manual box itself must
                    // also be dirty; with false, its value is returned as is.
                    if (cbxMir.Text.Equals(GlobalConsts.MANUAL_STR))
                    {
                        // manual check
                        if (nudManualMir.Visible)
                        {
                            if (nudManualMir.IsDirty || !p_checkDirty)
                            {
                                return Convert.ToInt32(nudManualMir.Value);
                            }
                        }
                        return -1;
                    }
                    else if (cbxMir.Text.Equals(GlobalConsts.MIR_CENTRAL_VALUE_NOT_LIMITED_DISPLAY))
                    {
                        return 0;
                    }
                    else
                    {
                        // Any remaining entry is a preset number, parsed from the displayed text.
                        return Convert.ToInt32(cbxMir.Text);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return -1;
            }
        }

        /// <summary>
        /// Places the error icon two pixels right of the control; epQos is set never to blink.
        /// </summary>
        private void SetValidationError(Control p_control, string p_msg)
        {
            this.epQos.SetIconAlignment(p_control, ErrorIconAlignment.MiddleRight);
            this.epQos.SetIconPadding(p_control, 2);
            this.epQos.SetError(p_control, p_msg);
        }

        /// <summary>
        /// Writes the full form state, not just the changes, to the opposite site and sends it.
        /// Returns setObjData's result, or false on any exception.
        /// </summary>
        private bool SetConfigurationToOppositeSite()
        {
            try
            {
                int tempMirValue;
                this.m_oduReflectorOpposite.QoSMode = (GlobalConsts.eQoSMode)cbxQosMode.SelectedValue;
                int[] tempPriorities = new int[4];
                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    // An unchecked queue gets weight 0, low priority -1 and MIR 0, which mark it
                    // as disabled.
                    if (!((CCheckBox)tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)tempQueue + 1)).Checked)
                    {
                        m_oduReflectorOpposite.SetQoSQWeight(0, (int)tempQueue + 1);
                        tempPriorities[(int)tempQueue] = -1;
                        m_oduReflectorOpposite.SetQoSQMir(0, (int)tempQueue + 1);
                    }
                    else
                    {
                        m_oduReflectorOpposite.SetQoSQWeight((int)((CNumericUpDown)m_tableControls[tempQueue][0]).Value, (int)tempQueue + 1);
                        // Only the low bound is stored per queue; each range is implied by the
                        // chain of lows.
                        tempPriorities[(int)tempQueue] = (int)((NumericalTextBox)this.m_tableControls[tempQueue][1]).Value;
                        tempMirValue = GetMIRDesiredValue((CComboBox)m_tableControls[tempQueue][3], (CNumericUpDown)m_tableControls[tempQueue][4],false);
                        // With p_checkDirty false, -1 comes only from a hidden manual box under
                        // Manual or from an exception; no MIR is written then.
                        if (tempMirValue != -1)
                        {
                            this.m_oduReflectorOpposite.SetQoSQMir(tempMirValue, (int)tempQueue + 1);
                        }
                    }
                }
                // Priorities go as one comma-separated string in queue order, e.g. 6,4,1,-1 when
                // best effort is off.
                this.m_oduReflectorOpposite.SetQoSPriorities(tempPriorities[0] + "," + tempPriorities[1] + "," + tempPriorities[2] + "," + tempPriorities[3], (GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue);
                return this.m_oduReflectorOpposite.setObjData();
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;

            }
        }

        /// <summary>
        /// Checks the weights and priority ranges of the checked queues, marking offending boxes
        /// through epQos. Returns false on any error. p_msg receives only the under-allocated
        /// weight warning, which does not block.
        /// </summary>
        private bool ValidateConfiguration(out string p_msg)
        {
            p_msg = string.Empty;
            bool weightsValidated = true, prioritiesValidated = true;
            bool priorityPreAllocated = true;
            decimal sum = 0;
            int upperBorder;
            int expectedHighPriority;
            int lastLowPriority = 0;
            Control lastErrorControl = null;
            decimal oneWeightValue;

            try
            {
                // The RT and NRT weights together are limited by the model's MaxRtWeight, and only
                // when both queues are checked.
                if (this.chkRt.Checked && this.chkNRt.Checked && (this.nudWeightRt.Value + this.nudWeightNRt.Value > this.m_qosModel.MaxRtWeight))
                {
                    this.SetValidationError(this.nudWeightRt, string.Format(GlobalResource.qosRtWeightError, this.m_qosModel.MaxRtWeight));
                    weightsValidated = false;
                }

                if ((GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue == GlobalConsts.eQoSMode.eVlan)
                {
                    expectedHighPriority = MAX_VLAN_PRIORITY;
                }
                else
                {
                    expectedHighPriority = MAX_DIFFSERV_PRIORITY;
                }
                // upperBorder keeps the top value. While expectedHighPriority still equals it, no
                // queue has passed yet, which is how the first checked queue is recognised.
                upperBorder = expectedHighPriority;

                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    if (((CCheckBox)this.tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)tempQueue + 1)).Checked)
                    {
                        #region Weight Validation
                        // Weight checks stop at the first error, so at most one weight box is
                        // marked.
                        if (weightsValidated)
                        {
                            // Weights are rounded half away from zero and written back (e.g. 12.5
                            // becomes 13), so the sum and the values sent are whole numbers.
                            oneWeightValue = Math.Round(((CNumericUpDown)m_tableControls[tempQueue][0]).Value, MidpointRounding.AwayFromZero);
                            ((CNumericUpDown)m_tableControls[tempQueue][0]).Value = oneWeightValue;
                            sum += oneWeightValue;
                            if (oneWeightValue == 0)
                            {
                                weightsValidated = false;
                                this.SetValidationError(m_tableControls[tempQueue][0], GlobalResource.qosZeroWeightError);
                            }
                            else if (sum > MAX_QUEUE_WEIGHT)
                            {
                                weightsValidated = false;
                                this.SetValidationError(m_tableControls[tempQueue][0], string.Format(GlobalResource.qosTotalQWeightError, MAX_QUEUE_WEIGHT));
                            }
                        }

                        #endregion Weight Validation

                        #region Priority Validation
                        // Example in VLAN mode: RT 7-6 leaves 5 expected, NRT 5-4 leaves 3, CL 3-1
                        // leaves 0, and BE 0-0 leaves -1. A high bound that differs from the
                        // expected value means a gap or overlap. A low bound above the expected
                        // high or below 0 is rejected too.
                        if (prioritiesValidated)
                        {
                            // the first enabled queue must start at the highest priority
                            if (upperBorder == expectedHighPriority && ((NumericalTextBox)m_tableControls[tempQueue][2]).Value != upperBorder)
                            {
                                // A wrong start on the first checked queue is reported as a range
                                // error on that queue's high box, not as a priority error.
                                prioritiesValidated = false;
                                priorityPreAllocated = false;
                                lastErrorControl = m_tableControls[tempQueue][2];
                            }
                            else if ( // priorty high not as expected for queue, or not positive integer - invalid
                                ((NumericalTextBox)m_tableControls[tempQueue][2]).Value != expectedHighPriority ||
                                ((NumericalTextBox)m_tableControls[tempQueue][2]).Value < 0)
                            {
                                // invalid
                                prioritiesValidated = false;
                            }
                            else if (((NumericalTextBox)m_tableControls[tempQueue][1]).Value >= 0 && ((NumericalTextBox)m_tableControls[tempQueue][1]).Value <= expectedHighPriority)
                            {
                                // The next checked queue must start right below this low bound.
                                expectedHighPriority = (int)((NumericalTextBox)m_tableControls[tempQueue][1]).Value - 1;
                            }
                            else
                            {
                                // invalid
                                prioritiesValidated = false;
                            }

                            if (!prioritiesValidated)
                            {
                                if (priorityPreAllocated)
                                {
                                    this.SetValidationError((NumericalTextBox)m_tableControls[tempQueue][2], GlobalResource.qosPriorityError);
                                }
                            }
                        }
                        #endregion Priority validation
                        // Updated for every checked queue, so after the loop it holds the last
                        // checked queue's low bound.
                        lastLowPriority = (int)((NumericalTextBox)m_tableControls[tempQueue][1]).Value;
                        if (priorityPreAllocated)
                        {
                            // The range error goes to the last checked queue's high box, unless a
                            // wrong start has already pinned it to the first checked queue.
                            lastErrorControl = m_tableControls[tempQueue][2];
                        }
                    }
                }

                // the last enabled queue must end at priority 0
                if (lastLowPriority != 0)
                {
                    priorityPreAllocated = false;
                }

                // error toolTip
                if (!priorityPreAllocated)
                {
                    prioritiesValidated = false;
                    this.SetValidationError(lastErrorControl, GlobalResource.qosPriorityRangeError);
                }
                // weights warning
                if (weightsValidated && sum < MAX_QUEUE_WEIGHT)
                {
                    // Example: weights 40, 30 and 20 sum to 90, so the confirmation in btnOK_Click
                    // carries a warning that not all 100% is allocated.
                    p_msg = string.Format(GlobalResource.qosNotAllocatedWeight, MAX_QUEUE_WEIGHT + "%");
                }
                return (weightsValidated && prioritiesValidated);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// Writes only what changed to this site's reflector, without sending, and returns true if
        /// anything was written. btnOK_Click calls setObjData afterwards only in that case.
        /// </summary>
        private bool SetConfiguration()
        {
            try
            {
                bool configChanged = false;
                if (this.cbxQosMode.IsDirty)
                {
                    this.m_oduReflector.QoSMode = (GlobalConsts.eQoSMode)cbxQosMode.SelectedValue;
                    configChanged = true;
                }

                GlobalConsts.eQoSDataArrays priorityQosArray;
                if ((GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue == GlobalConsts.eQoSMode.eVlan)
                {
                    priorityQosArray = GlobalConsts.eQoSDataArrays.eVlanPriority;
                }
                else
                {
                    priorityQosArray = GlobalConsts.eQoSDataArrays.eDiffservDscpRange;
                }

                int[] tempPriorities = new int[4];
                // Starts from the model's current priority array for the chosen mode, so queues
                // without changes keep their stored low bounds in the string sent.
                this.m_qosModel.QoSData[priorityQosArray].CopyTo(tempPriorities,0);

                int mirValue;
                bool priorityChanged = false;
                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    // A toggled checkbox sends the queue's whole state. Otherwise only the dirty
                    // weight, low bound and MIR of a checked queue are sent.
                    if (((CCheckBox)this.tblQosConfig.GetControlFromPosition((int)eColumns.eWeight-2, (int)tempQueue + 1)).IsDirty)
                    {
                        if (!((CCheckBox)tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)tempQueue + 1)).Checked)
                        {
                            m_oduReflector.SetQoSQWeight(0, (int)tempQueue + 1);
                            tempPriorities[(int)tempQueue] = -1;
                            priorityChanged = true;
                            m_oduReflector.SetQoSQMir(0, (int)tempQueue + 1);
                            configChanged = true;
                        }
                        else
                        {
                            m_oduReflector.SetQoSQWeight((int)((CNumericUpDown)m_tableControls[tempQueue][0]).Value, (int)tempQueue + 1);
                            tempPriorities[(int)tempQueue] = (int)((NumericalTextBox)this.m_tableControls[tempQueue][1]).Value;
                            priorityChanged = true;
                            mirValue = GetMIRDesiredValue((CComboBox)m_tableControls[tempQueue][3], (CNumericUpDown)m_tableControls[tempQueue][4],false);
                            if (mirValue != -1)
                            {
                                this.m_oduReflector.SetQoSQMir(mirValue, (int)tempQueue + 1);
                            }
                            configChanged = true;
                        }
                    }
                    else // weight unchanged
                    {
                        if (((CCheckBox)tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)tempQueue + 1)).Checked)
                        {
                            if (((CNumericUpDown)m_tableControls[tempQueue][0]).IsDirty)
                            {
                                m_oduReflector.SetQoSQWeight((int)((CNumericUpDown)m_tableControls[tempQueue][0]).Value, (int)tempQueue + 1);
                                configChanged = true;
                            }

                            if (((NumericalTextBox)m_tableControls[tempQueue][1]).IsDirty)
                            {
                                tempPriorities[(int)tempQueue] = (int)((NumericalTextBox)this.m_tableControls[tempQueue][1]).Value;
                                priorityChanged = true;
                            }
                            // With p_checkDirty true, an unchanged drop-down and manual box give
                            // -1, and nothing is written.
                            mirValue = GetMIRDesiredValue((CComboBox)m_tableControls[tempQueue][3], (CNumericUpDown)m_tableControls[tempQueue][4],true);
                            if (mirValue != -1)
                            {
                                this.m_oduReflector.SetQoSQMir(mirValue, (int)tempQueue + 1);
                                configChanged = true;
                            }
                        }
                    }
                }
                // All four bounds go as one string as soon as any queue's bound changed.
                if (priorityChanged)
                {
                    this.m_oduReflector.SetQoSPriorities(tempPriorities[0] + "," + tempPriorities[1] + "," + tempPriorities[2] + "," + tempPriorities[3], (GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue);
                    configChanged = true;
                }
                return configChanged;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return false;
            }
        }

        /// <summary>
        /// The model may raise this event off the UI thread; BeginInvoke re-posts the call to the
        /// form's thread before any control is touched.
        /// </summary>
        private void m_qosModel_QoSDataUpdated(object sender, QoSDataUpdatedEventArgs e)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new QoSDataUpdatedEventHandler(this.m_qosModel_QoSDataUpdated), new object[] { sender, e });
                return;
            }

            this.UpdateQoSData();
        }

        private void m_oduReflector_FailedGetData(GlobalConsts.eCommunityType p_communityType, GlobalConsts.eQueryStages p_queryStage)
        {
            if (this.InvokeRequired)
            {
                // Same re-posting to the UI thread as for data updates.
                this.BeginInvoke(new SiteReflectorFailedHandler(this.m_oduReflector_FailedGetData), new object[] { p_communityType, p_queryStage });
                return;
            }
            // Only a failed QoS query closes the dialog; failures at other query stages are
            // ignored here.
            if (p_queryStage == GlobalConsts.eQueryStages.oduGetQosData)
            {
                MessageBox.Show(GlobalResource.LinkWzdMsg_FailedToRetrieve, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                this.Close();
            }
            return;
        }

        /// <summary>
        /// Keeps at least one queue checked. An uncheck that would leave none is reverted, with the
        /// handler detached so the revert does not re-enter. Otherwise the row is enabled or
        /// disabled, and on enable all ranges are recomputed.
        /// </summary>
        private void chkQueue_CheckedChanged(object sender, EventArgs e)
        {
            if (!this.m_isLoaded)
            {
                return;
            }
            this.epQos.Clear();
            bool moreThanOneChecked = true;
            CheckBox tempChk = sender as CheckBox;
            // The sender is already unchecked here, so finding any checked box means another queue
            // is still on.
            if (!tempChk.Checked)
            {
                moreThanOneChecked = false;
                // check if more than one is checked - than free checking.
                foreach (GlobalConsts.eQoSQueues queue in this.m_tableControls.Keys)
                {
                    if (((CCheckBox)tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)queue + 1)).Checked)
                    {
                        moreThanOneChecked = true;
                        break;
                    }
                }
            }

            if (moreThanOneChecked)
            {
                EnableDisableQueue(this.tblQosConfig.GetRow(tempChk), tempChk.Checked, true);
            }
            else
            {
                tempChk.CheckedChanged -= new EventHandler(this.chkQueue_CheckedChanged);
                tempChk.CheckState = CheckState.Checked;
                tempChk.CheckedChanged += new EventHandler(this.chkQueue_CheckedChanged);
            }
        }

        /// <summary>
        /// Caps the total of the four weights at 100 by taking the excess off the box just changed,
        /// if that keeps it at 0 or more. Example: with NRT 30, CL 30 and BE 20, raising RT to 35
        /// gives 115, so RT is set back to 20. That reassignment re-enters this handler, which then
        /// finds 100 and stops.
        /// </summary>
        private void nudWeight_ValueChanged(object sender, EventArgs e)
        {
            if (!this.m_isLoaded)
            {
                return;
            }
            this.epQos.Clear();
            NumericUpDown tempNumeric = sender as NumericUpDown;
            // The cast truncates any fractional part of the sum.
            int sumWeights = (int)(this.nudWeightRt.Value + this.nudWeightNRt.Value + this.nudWeightCl.Value + this.nudWeightBe.Value);
            if (sumWeights > MAX_QUEUE_WEIGHT && tempNumeric.Value - (sumWeights - MAX_QUEUE_WEIGHT) >= 0)
            {
                tempNumeric.Value -= sumWeights - MAX_QUEUE_WEIGHT;
            }
        }

        /// <summary>
        /// Shows the manual rate box only while the Manual entry is selected; the row is taken from
        /// the drop-down's parent panel.
        /// </summary>
        private void cbxMir_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                if (!this.m_isLoaded)
                {
                    return;
                }
                this.epQos.Clear();

                CComboBox tempCbxDropDown = sender as CComboBox;
                bool manualMir = false;
                if (tempCbxDropDown.SelectedItem != null && tempCbxDropDown.SelectedItem.Equals(GlobalConsts.MANUAL_STR))
                {
                    manualMir = true;
                }
                else
                {
                    manualMir = false;
                }
                ((CNumericUpDown)this.m_tableControls[(GlobalConsts.eQoSQueues)(this.tblQosConfig.GetRow(tempCbxDropDown.Parent)-1)][4]).Visible = manualMir;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        /// <summary>
        /// Rebuilds the table for the new mode. m_isLoaded is cleared meanwhile, so the check and
        /// drop-down changes made here are ignored by their handlers.
        /// </summary>
        private void cbxQosMode_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (!this.m_isLoaded)
            {
                return;
            }
            this.epQos.Clear();

            this.m_isLoaded = false;
            if ((GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue == GlobalConsts.eQoSMode.eNone)
            {
                // disable all queues
                this.lblPriorityHeader.Text = string.Format(GlobalResource.qosTableHeaderPriority, GlobalResource.qosTableHeaderQueue);
                this.tblQosConfig.Enabled = false;
                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    EnableDisableQueue((int)tempQueue + 1, false, false);
                }
                this.lblRtWeightNotify.Visible = false;
            }
            else
            {
                this.lblPriorityHeader.Text = string.Format(GlobalResource.qosTableHeaderPriority,  this.cbxQosMode.Text);
                this.tblQosConfig.Enabled = true;
                // firstTime true re-derives the check states from the new mode's stored array and
                // re-records their initial values.
                this.InitPrioritiesValues((GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue, true);
                foreach (GlobalConsts.eQoSQueues tempQueue in this.m_tableControls.Keys)
                {
                    if (((CCheckBox)this.tblQosConfig.GetControlFromPosition((int)eColumns.eWeight - 2, (int)tempQueue + 1)).Checked)
                    {
                        // Checked rows get their model weight back and their MIR reselected;
                        // unchecked rows stay cleared.
                        EnableDisableQueue((int)tempQueue + 1, true, false);
                    }
                }
                if (this.m_qosModel.MaxRtWeight < MAX_QUEUE_WEIGHT)
                {
                    this.lblRtWeightNotify.Visible = true;
                
                }
            }
            this.m_isLoaded = true;
        }

        /// <summary>
        /// Switching to None is sent at once, optionally to both sites, while staying in None just
        /// closes. Otherwise the form is validated, and the user picks Yes (both sites), No (this
        /// site only) or Cancel before the changes are sent. The dialog closes only when every send
        /// succeeded.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            bool configSucceeded = true;
            this.epQos.Clear();

            if (this.cbxQosMode.IsDirty)
            {
                if ((GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue == GlobalConsts.eQoSMode.eNone)
                {
                    // Yes also turns QoS off on the opposite site; this site is set to None either
                    // way.
                    DialogResult result = MessageBox.Show(GlobalResource.qosApplyBoth, this.Text,
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question);
                    if (result == DialogResult.Yes)
                    {
                        this.m_oduReflectorOpposite.QoSMode = GlobalConsts.eQoSMode.eNone;
                        configSucceeded = this.m_oduReflectorOpposite.setObjData();
                    }
                    this.m_oduReflector.QoSMode = GlobalConsts.eQoSMode.eNone;
                    // The &= keeps a failed opposite-site send from being masked by a successful
                    // local one.
                    configSucceeded &= this.m_oduReflector.setObjData();

                    if (!configSucceeded)
                    {
                        MessageBox.Show(GlobalResource.genMsg_SET_FAILED, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    }
                    else
                    {
                        this.Close();
                    }
                    return;
                }
            }
            else if ((GlobalConsts.eQoSMode)this.cbxQosMode.SelectedValue == GlobalConsts.eQoSMode.eNone)
            {
                // Mode None and unchanged: nothing is sent and the dialog simply closes.
                this.Close();
                return;
            }

            string msg;     //weights or priorities validation error or warning
            // Validation errors are already shown beside the offending boxes, so the dialog just
            // stays open.
            if (!this.ValidateConfiguration(out msg))
            {
                return;
            }
            if (msg.Equals(string.Empty))
            {
                msg = GlobalResource.qosApplyBoth;
            }
            else
            {
                msg += "\n\n" + GlobalResource.qosApplyBoth;
            }
            DialogResult res = MessageBox.Show(msg, this.Text, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question);
            if (res == DialogResult.Yes)
            {
                // The opposite site receives the full configuration, and its result is combined
                // with the local one below.
                configSucceeded = this.SetConfigurationToOppositeSite();
            }
            else if (res == DialogResult.Cancel)
            {
                return;
            }

            // Runs after both Yes and No.
            bool configChanged = this.SetConfiguration();
            if (configChanged)
            {
                configSucceeded &= this.m_oduReflector.setObjData();
            }

            if (!configSucceeded)
            {
                MessageBox.Show(GlobalResource.genMsg_SET_FAILED, this.Text, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
            }
            else
            {
                this.Close();
            }
        }


        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Any edit of a priority box removes the markers left by validation.
        /// </summary>
        private void ntxtPriority_ValueChanged(object sender, EventArgs e)
        {
            this.epQos.Clear();
        }

        /// <summary>
        /// Unsubscribes from the model and the reflector before dropping the references, so they
        /// stop calling into a disposed form. InitializeComponent always creates components.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                this.RemoveEvents();
                m_oduReflector = null;
                m_qosModel = null;

                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
