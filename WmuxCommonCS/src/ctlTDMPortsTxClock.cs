/*
 * Builds a two-row grid of Tx-clock trunk ports and keeps each port's image, enabled state and
 * initial value in step with a Tx-clock state table keyed by trunk. The constructor sizes the
 * panels, then lets the base AddTDMPorts call addTDMPort once per trunk. With an even trunk count,
 * odd indices go to the top row and even ones to the bottom, and m_portsArray holds every port.
 * Callers run InitTxClockValues with the services bitmap and current table first;
 * SetSelectedTxClockValue then changes checked ports, and GetTxClockDesiredTable and IsDirty
 * report what changed. Top-row ports use plain images and bottom-row ports the "_R" variants
 * throughout. Errors are logged and swallowed, so a loop may finish only part of its work.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using WmuxCommonCS.Properties;

namespace WmuxCommonCS
{
    /// <summary>
    /// Control that Manage TDM ports that are only contain Tx clock
    /// </summary>
    public class ctlTDMPortsTxClock : ctlTDMPorts
    {
        #region constructors

        /// <summary>
        /// Instance field initializers, so the three help strings are read from the resources once
        /// per control, before the base constructor body runs; CreateTooltipMessage joins them.
        /// </summary>
        private readonly string TXC_HELP_TRANSPARENT = GlobalResource.LinkWzdMsg_TTC_HELP_TRANSPARENT;
        private readonly string TXC_HELP_LOOP_TIMED = GlobalResource.LinkWzdMsg_TTC_HELP_LOOP_TIMED;
        private readonly string TXC_HELP_INTERNAL = GlobalResource.LinkWzdMsg_TTC_HELP_INTERNAL;

        /// <summary>
        /// Constructor
        /// Control the design of the control
        /// Create TDM Ports of structure of 2 rows, when each row contians are half of the ports
        /// </summary>
        /// <param name="trunksNumber">Number of supported ports</param>
        public ctlTDMPortsTxClock(int p_trunksNumber)
            :
            base(p_trunksNumber)
        {
            // Sizing has to follow the base constructor, which stores the trunk count; for 24
            // trunks the control becomes 35*24/2 = 420 pixels wide, room for twelve 35-pixel ports
            // per row.
            this.InitContanerConrtols();
            // Fills both rows through the addTDMPort override below and then sorts m_portsArray,
            // so every later loop addresses ports by list position.
            this.AddTDMPorts();
        }
        #endregion

        #region public methods

        /// <summary>
        /// Add new TDM port into port array
        /// </summary>
        /// <param name="p_panel">Panel that will contain the port</param>
        /// <param name="p_index">Index of the port</param>
        /// <param name="p_isTop">if set to <c>true</c> [is top].</param>
        protected override void addTDMPort(System.Windows.Forms.Panel p_panel, int p_index, bool p_isTop)
        {
            try
            {
                // The port is handed this control's components container.
                cmpTDMPortTxClock port = new cmpTDMPortTxClock(this.components);
                // The port joins the panel before its attributes and size are set, and joins
                // m_portsArray only after everything succeeds, so a failure can leave a port in
                // the panel but not in the list.
                p_panel.Controls.Add(port);
                port.InitPortBaseAttributes();
                // 35 pixels wide to match the trunk-number labels that AddTrunkIndex adds, so each
                // number sits over its port.
                port.Size = new System.Drawing.Size(35, 27);
                // Top-row ports get the plain image and bottom-row ports the mirrored "_R" image.
                if (p_isTop)
                {
                    port.Image = (System.Drawing.Image)Resources.port_Base.ToBitmap();
                }
                else
                {
                    port.Image = (System.Drawing.Image)Resources.port_Base_R.ToBitmap();
                }
                // TabIndex and Tag both keep the 1-based trunk index, e.g. 23 in the top row and
                // 24 in the bottom row for 24 trunks.
                port.TabIndex = p_index;    // for ascending creation
                port.Tag = p_index;
                m_portsArray.Add(port);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion

        #region private/static methods

        /// <summary>
		/// Get the proper image for matching tx clock state
		/// </summary>
		/// <param name="p_state">The state.</param>
		/// <param name="index">Index of indicate the orientation of the image</param>
		/// <returns></returns>
        internal static Image GetTxClockImage(GlobalConsts.eTXClockStates p_state, int index)
        {
            // Stays null for any state not listed, such as eTXClockStateNotAvailable;
            // SetSelectedTxClockValue relies on that to change nothing.
            Image image = null;
            try
            {
                switch (p_state)
                {
                    case GlobalConsts.eTXClockStates.eTXClockStateTransparent:
                        // Parity here follows the 1-based trunk index: odd (top row) gets the
                        // plain image, even (bottom row) the "_R" image. This is the reverse of
                        // the list-position parity used elsewhere, where list position 0 is trunk
                        // 1.
                        if (index % 2 == 0)
                        {
                            image = Resources.Tx_TT_R.ToBitmap();
                        }
                        else
                        {
                            image = Resources.Tx_TT.ToBitmap();
                        }
                        break;
                    case GlobalConsts.eTXClockStates.eTXClockStateLocalLT:
                        if (index % 2 == 0)
                        {
                            image = Resources.Tx_LR_R.ToBitmap();
                        }
                        else
                        {
                            image = Resources.Tx_LR.ToBitmap();
                        }
                        break;
                    case GlobalConsts.eTXClockStates.eTXClockStateRemoteLT:
                        if (index % 2 == 0)
                        {
                            image = Resources.Tx_RL_R.ToBitmap();
                        }
                        else
                        {
                            image = Resources.Tx_RL.ToBitmap();
                        }
                        break;
                    case GlobalConsts.eTXClockStates.eTXClockStateLocalInternal:
                        if (index % 2 == 0)
                        {
                            image = Resources.Tx_IR_R.ToBitmap();
                        }
                        else
                        {
                            image = Resources.Tx_IR.ToBitmap();
                        }
                        break;
                    case GlobalConsts.eTXClockStates.eTXClockStateRemoteInternal:
                        if (index % 2 == 0)
                        {
                            image = Resources.Tx_RI_R.ToBitmap();
                        }
                        else
                        {
                            image = Resources.Tx_RI.ToBitmap();
                        }
                        break;
                }
                return image;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return image;
            }
        }


        /// <summary>
        /// Init Tx clock state according to the port services
        /// </summary>
        /// <param name="p_servicesBitmap">services bitmap</param>
        /// <param name="p_TxClockTable">The current status.</param>
        public void InitTxClockValues(int p_servicesBitmap, SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> p_TxClockTable)
        {

            try
            {
                // Bit i of the services bitmap says whether the port at list position i carries a
                // service.
                BitArray activeBitMap = GlobalMethods.convertIntToBitArray(p_servicesBitmap);
                SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> currentStatus = p_TxClockTable;
                // Unchecks every port first, so no earlier selection survives re-initialisation.
                base.ResetPorts();
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    // Ports without a service are disabled and keep whatever image they had; the
                    // IsDirty property then ignores them.
                    if (activeBitMap[i] == false)
                    {
                        m_portsArray[i].Enabled = false;
                    }
                    else
                    {
                        m_portsArray[i].Enabled = true;
                        // The table is keyed by list position cast to eTrunkIndices. A missing key
                        // makes SortedList throw KeyNotFoundException, which the catch logs,
                        // leaving all later ports untouched.
                        switch (currentStatus[(GlobalConsts.eTrunkIndices)i])
                        {
                            case GlobalConsts.eTXClockStates.eTXClockStateTransparent:
                                // Here i is a 0-based list position, so even i means trunk 1, 3, …
                                // in the top row and gets the plain image, the same choice
                                // GetTxClockImage makes for an odd trunk index.
                                if (i % 2 == 0)
                                {
                                    m_portsArray[i].Image = Resources.Tx_TT.ToBitmap();
                                }
                                else
                                {
                                    m_portsArray[i].Image = Resources.Tx_TT_R.ToBitmap();
                                }
                                break;
                            case GlobalConsts.eTXClockStates.eTXClockStateLocalLT:
                                if (i % 2 == 0)
                                {
                                    m_portsArray[i].Image = Resources.Tx_LR.ToBitmap();
                                }
                                else
                                {
                                    m_portsArray[i].Image = Resources.Tx_LR_R.ToBitmap();
                                }
                                break;
                            case GlobalConsts.eTXClockStates.eTXClockStateRemoteLT:
                                if (i % 2 == 0)
                                {
                                    m_portsArray[i].Image = Resources.Tx_RL.ToBitmap();
                                }
                                else
                                {
                                    m_portsArray[i].Image = Resources.Tx_RL_R.ToBitmap();
                                }
                                break;
                            case GlobalConsts.eTXClockStates.eTXClockStateLocalInternal:
                                if (i % 2 == 0)
                                {
                                    m_portsArray[i].Image = Resources.Tx_IR.ToBitmap();
                                }
                                else
                                {
                                    m_portsArray[i].Image = Resources.Tx_IR_R.ToBitmap();
                                }
                                break;
                            case GlobalConsts.eTXClockStates.eTXClockStateRemoteInternal:
                                if (i % 2 == 0)
                                {
                                    m_portsArray[i].Image = Resources.Tx_RI.ToBitmap();
                                }
                                else
                                {
                                    m_portsArray[i].Image = Resources.Tx_RI_R.ToBitmap();
                                }
                                break;
                        }
                        ((cmpTDMPortTxClock)m_portsArray[i]).UpdateInitialValue(currentStatus[(GlobalConsts.eTrunkIndices)i]);
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
		/// Get the selected service Tx Clock state
		/// </summary>
		/// <param name="p_TxClockTable">The current status.</param>
		/// <returns></returns>
        public GlobalConsts.eTXClockStates GetTxClockSelectedServiceValue(SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> p_TxClockTable)
        {
            // Returned unchanged when no port is checked or when the table lookup throws.
            GlobalConsts.eTXClockStates state = GlobalConsts.eTXClockStates.eTXClockStateNotAvailable;
            try
            {
                // Only the first checked port in list order is read, so with several checked ports
                // the result is the state of the lowest trunk.
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    if (m_portsArray[i].Checked)
                    {
                        state = p_TxClockTable[(GlobalConsts.eTrunkIndices)i];
                        break;
                    }
                }
                return state;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return state;
            }
        }

        /// <summary>
        /// Set the selected service to a defien state
        /// </summary>
        /// <param name="p_selectedState"></param>
        public void SetSelectedTxClockValue(GlobalConsts.eTXClockStates p_selectedState)
        {
            try
            {
                // Index 1 (odd) yields the plain image and 2 (even) the "_R" image; below they go
                // to even and odd list positions respectively, that is, the top and bottom rows.
                Image image = GetTxClockImage(p_selectedState, 1);
                Image image2 = GetTxClockImage(p_selectedState, 2);

                // A null image means the state has no picture, e.g. not available, and then no
                // port is changed or told of the new state. Only the first image is tested because
                // both come from the same switch case.
                if (image != null)
                {
                    for (int i = 0; i < m_portsArray.Count; i++)
                    {
                        // Every checked port takes the new state, not just the first one as in
                        // GetTxClockSelectedServiceValue.
                        if (m_portsArray[i].Checked)
                        {
                            if (i % 2 == 0)
                            {
                                m_portsArray[i].Image = image;
                            }
                            else
                            {
                                m_portsArray[i].Image = image2;
                            }
                            ((cmpTDMPortTxClock)m_portsArray[i]).StateChanged(p_selectedState);
                        }
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Create a table that holds desired state of Tx clock to send
        /// </summary>
        /// <returns></returns>
        public SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> GetTxClockDesiredTable()
        {
            // Capacity 16 is only a starting size; the SortedList grows as needed for 24 or 32
            // trunks.
            SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates> table = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eTXClockStates>(16);
            try
            {
                cmpTDMPortTxClock port;
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    port = (cmpTDMPortTxClock)m_portsArray[i];
                    // Dirty ports are included even when disabled, unlike the IsDirty property,
                    // which counts only enabled ports. Keys are distinct list positions cast to
                    // eTrunkIndices, so Add never meets a duplicate.
                    if (port.IsDirty)
                    {
                        table.Add((GlobalConsts.eTrunkIndices)i, port.CurrentTxClockState);
                    }
                }
                return table;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return table;
            }
        }

        /// <summary>
        /// Create a tooltip message that appear over the control
        /// </summary>
        public void CreateTooltipMessage(GlobalConsts.eTXClockAvailableStates p_availableState)
        {
            try
            {
                string message = string.Empty;
                // Any other available state leaves the message empty, and that empty text still
                // overwrites every port's tooltip.
                if (p_availableState == GlobalConsts.eTXClockAvailableStates.eTXClockTransparentOnly)
                {
                    message = TXC_HELP_TRANSPARENT;
                }
                else if (p_availableState == GlobalConsts.eTXClockAvailableStates.eTXClockFullSupport)
                {
                    // Full support shows all three help texts, separated by blank lines.
                    message = TXC_HELP_TRANSPARENT + "\r\n\r\n" + TXC_HELP_LOOP_TIMED + "\r\n\r\n" + TXC_HELP_INTERNAL;
                }

                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    ((cmpTDMPortTxClock)m_portsArray[i]).TooltipMessage = message;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }
        #endregion

        #region Properties

        /// <summary>
        /// Gets a value indicating whether this instance is dirty.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is dirty; otherwise, <c>false</c>.
        /// </value>
        public override bool IsDirty
        {
            get
            {
                bool retVal = false;
                cmpTDMPortTxClock port;
                // The foreach casts each entry to cmpTDMPortTxClock, which holds because
                // addTDMPort only adds that type.
                foreach (cmpTDMPortTxClock p in m_portsArray)
                {
                    port = p;
                    // Disabled ports, that is those without a service after InitTxClockValues,
                    // never count as dirty; an empty list gives false.
                    if (port.Enabled && port.IsDirty)
                    {
                        retVal = true;
                        break;
                    }
                }
                return retVal;
            }
        }
        #endregion
    }

}
