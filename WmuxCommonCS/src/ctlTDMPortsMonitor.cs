/*
 * Shows the live alarm and loopback status of each trunk port as an image, and redraws a port only
 * when its reported status changes. The constructor builds no ports. Init records the side and
 * trunk count, builds the ports and fills the array that clear uses, and Update rebuilds
 * everything when the trunk count changes. Each cmpTDMPortMonitor keeps its last
 * CurrentTrunkStatus and LoopbackStatus, and the two updateTDMPorts overloads compare these with
 * new readings to skip unchanged ports. Even positions use _up images and odd ones _bottom images.
 * The control holds nothing to save, so IsDirty is always false.
 */
using System;
using System.Windows.Forms;
using System.Drawing;
using System.Collections.Generic;
using System.Collections;

namespace WmuxCommonCS
{
    public class ctlTDMPortsMonitor : ctlTDMPorts
    {
        #region Fields
        /// <summary>
        /// Guards Init so the ports are built only once. Update clears it before rebuilding.
        /// </summary>
        bool m_isInitialized = false;
        /// <summary>
        /// Selects left (local) or right (remote) loopback images. Only Init sets it.
        /// </summary>
        bool m_isLocal;

        /// <summary>
        /// Sixteen statuses that clear passes to updateTDMPorts. InitClearStatusesArray fills every
        /// entry with NotAvailable during Init.
        /// </summary>
        GlobalConsts.eTrunkStatus[] m_clearStatusesArr = new GlobalConsts.eTrunkStatus[16];
        #endregion Fields

        #region Constructors
        /// <summary>
        /// Leaves the control without ports, so Init must run before any update or clear has ports
        /// to draw.
        /// </summary>
        public ctlTDMPortsMonitor()
        {

        }
        #endregion Constructors

        #region Methods

        /// <summary>
        /// Adds a trunk-number label 28 pixels wide, the same width as a monitor port, with the
        /// caller's text and alignment.
        /// </summary>
        protected override void AddTrunkIndex(Panel p_panel, string p_index, ContentAlignment p_textAlignment)
        {
            try
            {
                Label index = new Label();
                InitLabelBaseAttributes(index);
                index.Size = new Size(28, 12);
                index.Text = p_index;
                index.TextAlign = p_textAlignment;
                p_panel.Controls.Add(index);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// Creates one monitor port, shown with the disabled top or bottom image until its first
        /// status arrives. Its position in m_portsArray is the index that the update methods use
        /// into p_curStatuses and the loopback table, so ports must be added in trunk order.
        /// </summary>
        protected override void addTDMPort(Panel p_panel, int p_index, bool p_isTop)
        {
            try
            {
                //create new port
                cmpTDMPortMonitor tdmPort = new cmpTDMPortMonitor(components);
                p_panel.Controls.Add(tdmPort);
                tdmPort.InitPortBaseAttributes();

                tdmPort.FlatStyle = FlatStyle.Flat;
                tdmPort.Size = new Size(28, 25);
                if (p_isTop)
                {
                    tdmPort.Image = Properties.Resources.port_disable_up;
                }
                else
                {
                    tdmPort.Image = Properties.Resources.port_disable_bottom;
                }
                tdmPort.TabIndex = p_index;
                tdmPort.Tag = p_index;
                tdmPort.BackColor = Color.White;
                m_portsArray.Add(tdmPort);
            }
            catch (Exception ex)
            {
                // A failure is only logged, and the port is then not appended to m_portsArray.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion Methods

        #region Properties
        /// <summary>
        /// The monitor only displays status, so it never reports unsaved changes.
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                return false;
            }
        }

        #endregion Properties

        #region Methods

        /// <summary>
        /// Sets every entry to NotAvailable, the status that clear hands to updateTDMPorts for each
        /// port.
        /// </summary>
        private void InitClearStatusesArray()
        {
            try
            {
                for (int i = 0; i < m_clearStatusesArr.Length; i++)
                {
                    m_clearStatusesArr[i] = GlobalConsts.eTrunkStatus.NotAvailable;
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// Init array of TDM ports BackgroundImages
        /// </summary>
        public void Init(int p_trunksNumber, bool p_isLocal)
        {
            // Repeat calls are ignored until Update resets m_isInitialized, so a different side or
            // trunk count passed here later has no effect.
            if (!m_isInitialized)
            {
                m_isLocal = p_isLocal;
                // Stored before AddTDMPorts builds the ports. Update later compares it with a new
                // count to decide whether to rebuild.
                m_supportedTrunksNumber = p_trunksNumber;
                AddTDMPorts();
                InitClearStatusesArray();
                m_isInitialized = true;
            }
        }


        /// <summary>
        /// updateTDMPorts - update the GUI TDM ports bitmaps during runtime
        /// </summary>
        public void updateTDMPorts(GlobalConsts.eTrunkStatus[] p_curStatuses, SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> p_loopbackTable, int p_activeTrunks)
        {
            // For each port whose bit in p_activeTrunks is set, the port is redrawn from its new
            // status. For each port whose bit is clear, the port is reset to the disabled image
            // unless it already shows NotAvailable. p_curStatuses is indexed by port position and
            // must cover every active port.
            try
            {
                BitArray ba = GlobalMethods.convertIntToBitArray(p_activeTrunks);
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    if (ba[i])
                    {
                        // A LineLoopBack port is examined again even when its status is unchanged,
                        // because the loopback kind in the table can change while the trunk status
                        // stays LineLoopBack.
                        if (((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus != p_curStatuses[i] || p_curStatuses[i] == GlobalConsts.eTrunkStatus.LineLoopBack)
                        {
                            switch (p_curStatuses[i])
                            {
                                case GlobalConsts.eTrunkStatus.NotAvailable:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_disable_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_disable_bottom;
                                        }
                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.NoAlarm:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_normal_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_normal_bottom;
                                        }
                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.AIS:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_AIS_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_AIS_bottom;
                                        }
                                        break;
                                    }
                                // The image changes only when the table has data and its entry
                                // differs from the port's LoopbackStatus. With a null or empty
                                // table, the port keeps its previous image. Example: an even port
                                // on the local side that showed Line and now reads Reverse gets
                                // port_left_Reverse_up. A missing key throws and stops the loop.
                                case GlobalConsts.eTrunkStatus.LineLoopBack:
                                    {
                                        //the change will be only when the status changes
                                        if (p_loopbackTable != null && p_loopbackTable.Count > 0 && ((cmpTDMPortMonitor)m_portsArray[i]).LoopbackStatus != p_loopbackTable[(GlobalConsts.eTrunkIndices)i])
                                        {
                                            m_portsArray[i].Image = ctlTDMPortsLoopback.GetLoopbackMonitorImage(p_loopbackTable[(GlobalConsts.eTrunkIndices)i], i, m_isLocal);
                                            ((cmpTDMPortMonitor)m_portsArray[i]).LoopbackStatus = p_loopbackTable[(GlobalConsts.eTrunkIndices)i];
                                        }
                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.LOS:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_LOS_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_LOS_bottom;
                                        }
                                        break;
                                    }
                                // Any other status, including ReverseLineLoopback, leaves the
                                // image unchanged here, but the status is still recorded below.
                                default:
                                    break;
                            }

                            // Any status other than LineLoopBack resets LoopbackStatus to None. A
                            // later LineLoopBack reading then differs from the stored value, so
                            // the loopback image is drawn again.
                            if (p_curStatuses[i] != GlobalConsts.eTrunkStatus.LineLoopBack)
                            {
                                ((cmpTDMPortMonitor)m_portsArray[i]).LoopbackStatus = GlobalConsts.eLoopback.eLoopbackNone;
                            }

                            ((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus = p_curStatuses[i];
                        }
                        else
                        {
                            continue; //if status hasn't changes - no need for update
                        }
                    }
                    else
                    {
                        // An inactive port is redrawn as disabled only once. After that, its
                        // NotAvailable status makes later calls skip it.
                        if (((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus == GlobalConsts.eTrunkStatus.NotAvailable)
                        {
                            continue; //if it's already clear - continue to next iteration
                        }
                        else
                        {
                            //else, need to clear
                            if (i % 2 == 0) //upper port - TOP
                            {
                                m_portsArray[i].Image = Properties.Resources.port_disable_up;
                            }
                            else //bottom port
                            {
                                m_portsArray[i].Image = Properties.Resources.port_disable_bottom;
                            }
                            ((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus = GlobalConsts.eTrunkStatus.NotAvailable;
                            ((cmpTDMPortMonitor)m_portsArray[i]).LoopbackStatus = GlobalConsts.eLoopback.eLoopbackNone;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                // A failure, such as a short p_curStatuses or a missing table key, is logged, and
                // the remaining ports keep their old images and statuses.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// Variant without a loopback table. A port is redrawn only when its status value changes.
        /// Both LineLoopBack and ReverseLineLoopback are drawn directly from m_isLocal, left for
        /// local and right for remote. LoopbackStatus is reset only when a port is cleared.
        /// </summary>
        public void updateTDMPorts(GlobalConsts.eTrunkStatus[] p_curStatuses, int p_activeTrunks)
        {
            try
            {
                BitArray ba = GlobalMethods.convertIntToBitArray(p_activeTrunks);
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    if (ba[i])
                    {
                        // Unlike the other overload, an unchanged LineLoopBack status is not
                        // redrawn, because no table can report a change of loopback kind.
                        if (((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus != p_curStatuses[i])
                        {
                            switch (p_curStatuses[i])
                            {
                                case GlobalConsts.eTrunkStatus.NotAvailable:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_disable_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_disable_bottom;
                                        }
                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.NoAlarm:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_normal_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_normal_bottom;
                                        }
                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.AIS:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_AIS_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_AIS_bottom;
                                        }
                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.LineLoopBack:
                                    {
                                        // Uses the same four images that GetLoopbackMonitorImage
                                        // returns for eLoopbackLine. For example, an odd port on
                                        // the remote side gets port_right_Line_bottom.
                                        if (m_isLocal)
                                        {
                                            if (i % 2 == 0) //upper port - TOP
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_left_Line_up;
                                            }
                                            else //bottom port
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_left_Line_bottom;
                                            }
                                        }
                                        else
                                        {
                                            if (i % 2 == 0) //upper port - TOP
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_right_Line_up;
                                            }
                                            else //bottom port
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_right_Line_bottom;
                                            }
                                        }

                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.ReverseLineLoopback:
                                    {
                                        // Uses the images that GetLoopbackMonitorImage returns for
                                        // eLoopbackReverse.
                                        if (m_isLocal)
                                        {
                                            if (i % 2 == 0) //upper port - TOP
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_left_Reverse_up;
                                            }
                                            else //bottom port
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_left_Reverse_bottom;
                                            }
                                        }
                                        else
                                        {
                                            if (i % 2 == 0) //upper port - TOP
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_right_Reverse_up;
                                            }
                                            else //bottom port
                                            {
                                                m_portsArray[i].Image = Properties.Resources.port_right_Reverse_bottom;
                                            }
                                        }

                                        break;
                                    }
                                case GlobalConsts.eTrunkStatus.LOS:
                                    {
                                        if (i % 2 == 0) //upper port - TOP
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_LOS_up;
                                        }
                                        else //bottom port
                                        {
                                            m_portsArray[i].Image = Properties.Resources.port_LOS_bottom;
                                        }
                                        break;
                                    }
                                default:
                                    break;
                            }

                            ((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus = p_curStatuses[i];
                        }
                    }
                    else
                    {
                        // An inactive port that still shows a status is reset once. Ports already
                        // NotAvailable are left alone.
                        if (((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus != GlobalConsts.eTrunkStatus.NotAvailable)
                        {
                            //else, need to clear
                            if (i % 2 == 0) //upper port - TOP
                            {
                                m_portsArray[i].Image = Properties.Resources.port_disable_up;
                            }
                            else //bottom port
                            {
                                m_portsArray[i].Image = Properties.Resources.port_disable_bottom;
                            }
                            ((cmpTDMPortMonitor)m_portsArray[i]).CurrentTrunkStatus = GlobalConsts.eTrunkStatus.NotAvailable;
                            ((cmpTDMPortMonitor)m_portsArray[i]).LoopbackStatus = GlobalConsts.eLoopback.eLoopbackNone;
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// clear all indications
        /// </summary>
        public void clear()
        {
            try
            {
                // An active mask of 0 sets no bits, so every port takes the clearing branch, and
                // the entries of m_clearStatusesArr are not read for any port.
                updateTDMPorts(m_clearStatusesArr, 0);
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        public void Update(int p_trunksNumber, bool p_isLocal)
        {
            try
            {
                // Acts only when the control is already initialized and the trunk count differs. A
                // change of p_isLocal alone is ignored, and before Init nothing happens.
                if (m_isInitialized && m_supportedTrunksNumber != p_trunksNumber)
                {
                    // The old ports are removed and cleared, and then m_isInitialized is reset so
                    // that Init does not skip the rebuild.
                    RemovePorts();
                    clear();
                    m_isInitialized = false;
                    Init(p_trunksNumber, p_isLocal);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        #endregion Methods
    }
}
