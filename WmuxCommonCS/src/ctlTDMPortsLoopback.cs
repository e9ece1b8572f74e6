/*
 * Shows a row of trunk ports as loopback toggle buttons, draws each port's image from its loopback
 * state, and reports the user's choices back. The constructor records whether the control serves
 * the local or the remote side and then builds the ports. addTDMPort creates each
 * cmpTDMPortLoopback and appends it to m_portsArray, and a port's position there is the trunk
 * index used in every table lookup. InitLoopbackValues loads the device state,
 * SetSelectedLoopbackValue changes the checked ports, and GetLoopbackDesiredTable,
 * ValidateLoopback and IsDirty read the ports' dirty flags and current states back out. Even
 * positions are treated as top ports and odd ones as bottom ports, and GetLoopbackMonitorImage is
 * also called by ctlTDMPortsMonitor.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;
using System.Collections.Generic;

namespace WmuxCommonCS
{
    public class ctlTDMPortsLoopback : ctlTDMPorts
    {
        /// <summary>
        /// True when the ports belong to the local side. It is passed to every port built in
        /// addTDMPort.
        /// </summary>
        bool m_isLocal;
        /// <summary>
        /// p_trunksNumber goes to the base class. m_isLocal is assigned before AddTDMPorts because
        /// addTDMPort reads it as each port is created.
        /// </summary>
        public ctlTDMPortsLoopback(int p_trunksNumber, bool p_isLocal) : base(p_trunksNumber)
        {
            m_isLocal = p_isLocal;
            InitContanerConrtols(); 
            AddTDMPorts();
        }

        #region static methods
        /// <summary>
        /// Picks the image for one port from its loopback state. The state selects the image
        /// family, p_isLocal selects left (local) or right (remote), and an even index selects the
        /// _R variant. This parity is the reverse of port placement, which is why
        /// SetSelectedLoopbackValue asks for index 1 to get a top-port image. Each call makes a new
        /// bitmap from the resource through ToBitmap.
        /// </summary>
        internal static Image GetLoopbackImage(GlobalConsts.eLoopback p_state, int index, bool p_isLocal)
        {
            Image retVal = null;
            try
            {
                switch (p_state)
                {
                    // Normal ignores p_isLocal, because both sides share the base images; e.g.
                    // index 0 gives port_Base_R and index 1 gives port_Base.
                    case GlobalConsts.eLoopback.eLoopbackNormal:
                        {
                            if (index % 2 == 0)
                            {
                                retVal = global::WmuxCommonCS.Properties.Resources.port_Base_R.ToBitmap();
                            }
                            else
                            {
                                retVal = global::WmuxCommonCS.Properties.Resources.port_Base.ToBitmap();
                            }
                            break;
                        }
                    // Example: index 2 on the remote side gives port_right_Reverse_R, and index 3
                    // on the local side gives port_left_Reverse.
                    case GlobalConsts.eLoopback.eLoopbackReverse:
                        {
                            if (index % 2 == 0) //upper port - TOP
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Reverse_R.ToBitmap();
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Reverse_R.ToBitmap();
                                }
                            }
                            else //bottom port
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Reverse.ToBitmap();
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Reverse.ToBitmap();
                                }
                            }
                            break;
                        }
                    case GlobalConsts.eLoopback.eLoopbackLine:
                        {
                            if (index % 2 == 0) //upper port - TOP
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Line_R.ToBitmap();
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Line_R.ToBitmap();
                                }
                            }
                            else //bottom port
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Line.ToBitmap();
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Line.ToBitmap();
                                }
                            }

                            break;
                        }
                    // Any other state, such as eLoopbackNone, leaves retVal null, so callers must
                    // handle a null image.
                    default:
                        break;
                }
                return retVal;
            }
            catch (Exception ex)
            {
                // The error is only logged, and whatever retVal held at that point is returned
                // instead of an exception reaching the caller.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return retVal;
            }
        }
        /// <summary>
        /// Picks the monitor-view image for a trunk in loopback. Only Line and Reverse have images,
        /// chosen by side (left for local, right for remote) and by index: even indexes take the
        /// _up image and odd ones the _bottom image, which matches the monitor's top and bottom
        /// rows. Normal and every other state return null, and the resources are returned as
        /// stored, without ToBitmap.
        /// </summary>
        internal static Image GetLoopbackMonitorImage(GlobalConsts.eLoopback p_state, int index, bool p_isLocal)
        {
            Image retVal = null;
            try
            {
                switch (p_state)
                {
                    case GlobalConsts.eLoopback.eLoopbackLine:
                        {
                            if (index % 2 == 0) //upper port - TOP
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Line_up;
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Line_up;
                                }
                            }
                            else //bottom port
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Line_bottom;
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Line_bottom;
                                }
                            }
                            break;
                        }
                    case GlobalConsts.eLoopback.eLoopbackReverse:
                        {
                            if (index % 2 == 0) //upper port - TOP
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Reverse_up;
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Reverse_up;
                                }
                            }
                            else //bottom port
                            {
                                if (p_isLocal)
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_left_Reverse_bottom;
                                }
                                else
                                {
                                    retVal = global::WmuxCommonCS.Properties.Resources.port_right_Reverse_bottom;
                                }
                            }
                            break;
                        }
                    default:
                        break;
                }
                return retVal;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return retVal;
            }
        }
        #endregion

        /// <summary>
        /// Creates one loopback port in the given panel. Later methods use its position in
        /// m_portsArray as the trunk index, so ports must be added in trunk order. p_index is
        /// stored in TabIndex and Tag.
        /// </summary>
        protected override void addTDMPort(Panel p_panel, int p_index, bool p_isTop)
        {
            try
            {
                //create new port
                cmpTDMPortLoopback tdmPort = new cmpTDMPortLoopback(components, m_isLocal);
                p_panel.Controls.Add(tdmPort);
                tdmPort.InitPortBaseAttributes();
                tdmPort.Size = new System.Drawing.Size(35, 27);
                // Top ports start with the plain base image and bottom ports with the _R variant.
                // This is the same pair InitLoopbackValues uses for the Normal state.
                if (p_isTop)
                {
                    tdmPort.Image = global::WmuxCommonCS.Properties.Resources.port_Base.ToBitmap();
                }
                else
                {
                    tdmPort.Image = global::WmuxCommonCS.Properties.Resources.port_Base_R.ToBitmap();
                }
                tdmPort.TabIndex = p_index;
                tdmPort.Tag = p_index;
                m_portsArray.Add(tdmPort);
            }
            catch (Exception ex)
            {
                // A failure is only logged, and in that case the port is not appended to
                // m_portsArray.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// gets the Loopback mode according to local and remote loopback values
        /// </summary>
        /// <param name="p_localLoopback"></param>
        /// <param name="p_remoteLoopback"></param>
        /// <returns></returns>
        private GlobalConsts.eLoopbackModes GetLoopbackMode(GlobalConsts.eLoopback p_localLoopback, GlobalConsts.eLoopback p_remoteLoopback)
        {
            // Combines one port's local and remote states into a single mode. Normal on both sides
            // gives ModeNormal. Reverse or Line on exactly one side, with Normal on the other,
            // gives the Local or Remote variant for that side; e.g. local Normal with remote Line
            // gives eLoopbackModeRemoteLine. Line on both sides gives ModeLine. Every other pair,
            // such as Reverse on both sides, Reverse with Line, or any eLoopbackNone, stays
            // eLoopbackModeNone.
            GlobalConsts.eLoopbackModes retVal = GlobalConsts.eLoopbackModes.eLoopbackModeNone;
            try
            {
                if (p_localLoopback == GlobalConsts.eLoopback.eLoopbackNormal && p_remoteLoopback == GlobalConsts.eLoopback.eLoopbackNormal)
                {
                    retVal = GlobalConsts.eLoopbackModes.eLoopbackModeNormal;
                }
                else if (p_localLoopback == GlobalConsts.eLoopback.eLoopbackNormal && p_remoteLoopback == GlobalConsts.eLoopback.eLoopbackReverse)
                {
                    retVal = GlobalConsts.eLoopbackModes.eLoopbackModeRemoteReverse;
                }
                else if (p_localLoopback == GlobalConsts.eLoopback.eLoopbackReverse && p_remoteLoopback == GlobalConsts.eLoopback.eLoopbackNormal)
                {
                    retVal = GlobalConsts.eLoopbackModes.eLoopbackModeLocalReverse;
                }
                else if (p_localLoopback == GlobalConsts.eLoopback.eLoopbackNormal && p_remoteLoopback == GlobalConsts.eLoopback.eLoopbackLine)
                {
                    retVal = GlobalConsts.eLoopbackModes.eLoopbackModeRemoteLine;
                }
                else if (p_localLoopback == GlobalConsts.eLoopback.eLoopbackLine && p_remoteLoopback == GlobalConsts.eLoopback.eLoopbackNormal)
                {
                    retVal = GlobalConsts.eLoopbackModes.eLoopbackModeLocalLine;
                }
                else if (p_localLoopback == GlobalConsts.eLoopback.eLoopbackLine && p_remoteLoopback == GlobalConsts.eLoopback.eLoopbackLine)
                {
                    retVal = GlobalConsts.eLoopbackModes.eLoopbackModeLine;
                }
                return retVal;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return retVal;
            }
        }

        #region Methods
        /// <summary>
        /// init the loopback values
        /// </summary>
        /// <param name="p_servicesBitmap"></param>
        /// <param name="p_loopbackTable"></param>
        public void InitLoopbackValues(int p_servicesBitmap, SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> p_loopbackTable, bool p_isLocal)
        {
            // Applies the device's loopback table to the ports. Bit i of p_servicesBitmap enables
            // or disables port i, and each enabled port gets the image for its state and records
            // that state as its initial value. The p_isLocal argument chooses left or right images
            // here, not the m_isLocal field.
            try
            {
                // A null or empty table returns before ResetPorts, so the ports keep their
                // previous enabled state, images and values.
                if (p_loopbackTable == null || p_loopbackTable.Count == 0)
                {
                    return;
                }
                GlobalConsts.eLoopback curLoopbackState;
                BitArray ba = GlobalMethods.convertIntToBitArray(p_servicesBitmap);
                ResetPorts();
                // The loop runs over the ports, so the bit array must have at least as many bits
                // as there are ports.
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    // A disabled port is skipped entirely: its image is not changed and
                    // UpdateInitialValue is not called, so the table needs no entry for it.
                    if (ba[i] == false)
                    {
                        m_portsArray[i].Enabled = false;

                        continue;
                    }
                    else
                    {
                        m_portsArray[i].Enabled = true;
                    }
                    // Every enabled index must be a key in the table. A missing key throws, is
                    // logged below, and leaves the remaining ports unprocessed.
                    curLoopbackState = p_loopbackTable[(GlobalConsts.eTrunkIndices)i];

                    switch (curLoopbackState)
                    {
                        case GlobalConsts.eLoopback.eLoopbackNormal:
                            {
                                // Even positions are top ports and take the plain image; odd
                                // positions take the _R image. For example, port 3 in Line on the
                                // local side gets port_left_Line_R, and port 0 in Reverse on the
                                // remote side gets port_right_Reverse.
                                if (i % 2 == 0)
                                {
                                    m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_Base.ToBitmap();
                                }
                                else
                                {
                                    m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_Base_R.ToBitmap();
                                }
                                break;
                            }
                        case GlobalConsts.eLoopback.eLoopbackReverse:
                            {
                                if (i % 2 == 0) //upper port - TOP
                                {
                                    if (p_isLocal)
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_left_Reverse.ToBitmap();
                                    }
                                    else
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_right_Reverse.ToBitmap();
                                    }
                                }
                                else //bottom port
                                {
                                    if (p_isLocal)
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_left_Reverse_R.ToBitmap();
                                    }
                                    else
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_right_Reverse_R.ToBitmap();
                                    }
                                }
                                break;
                            }
                        case GlobalConsts.eLoopback.eLoopbackLine:
                            {
                                if (i % 2 == 0) //upper port - TOP
                                {
                                    if (p_isLocal)
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_left_Line.ToBitmap();
                                    }
                                    else
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_right_Line.ToBitmap();
                                    }
                                }
                                else //bottom port
                                {
                                    if (p_isLocal)
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_left_Line_R.ToBitmap();
                                    }
                                    else
                                    {
                                        m_portsArray[i].Image = WmuxCommonCS.Properties.Resources.port_right_Line_R.ToBitmap();
                                    }
                                }
                                break;
                            }
                        // Other states leave the current image as it is, but they are still passed
                        // to UpdateInitialValue after the switch.
                        default:
                            break;
                    }
                    ((cmpTDMPortLoopback)m_portsArray[i]).UpdateInitialValue(curLoopbackState);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// calculates Loopback mode according to selection of Local and Remote loopback
        /// </summary>
        /// <returns></returns>
        public GlobalConsts.eLoopbackModes GetLoopbackSelectedServiceValue(SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> p_localTable, SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> p_remoteTable)
        {
            // Stays eLoopbackModeNone when no port is checked, or when a table lookup throws
            // before the assignment.
            GlobalConsts.eLoopbackModes retVal = GlobalConsts.eLoopbackModes.eLoopbackModeNone;
            try
            {
                // Only the first checked port, the one with the lowest index, decides the result.
                // Any later checked ports are ignored.
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    if (m_portsArray[i].Checked)
                    {
                        // Both tables are indexed by the port's position. For example, with port 2
                        // checked, local Reverse and remote Normal at index 2 give
                        // eLoopbackModeLocalReverse. A missing key in either table throws and is
                        // logged.
                        retVal = GetLoopbackMode(p_localTable[(GlobalConsts.eTrunkIndices)i], p_remoteTable[(GlobalConsts.eTrunkIndices)i]);
                        break;
                    }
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
        /// sets the selected loopback value to the selected port.
        /// </summary>
        /// <param name="p_selectedState"></param>
        public void SetSelectedLoopbackValue(GlobalConsts.eLoopback p_selectedState, bool p_isLocal)
        {
            try
            {
                // GetLoopbackImage returns the _R variant for even indexes. So index 1 yields the
                // plain image used on top ports, and index 2 yields the _R image used on bottom
                // ports. For example, Reverse on the remote side gives port_right_Reverse for top
                // ports and port_right_Reverse_R for bottom ports, the same images
                // InitLoopbackValues draws.
                Image img = GetLoopbackImage(p_selectedState, 1, p_isLocal);
                Image img2 = GetLoopbackImage(p_selectedState, 2, p_isLocal);
                // Only img is tested. For a state that has no image, such as eLoopbackNone, both
                // images are null, so no port is redrawn and StateChanged is not called.
                if (img != null)
                {
                    for (int i = 0; i < m_portsArray.Count; i++)
                    {
                        // Every checked port is changed, not only the first one that
                        // GetLoopbackSelectedServiceValue reads.
                        if (m_portsArray[i].Checked)
                        {
                            if (i % 2 == 0)
                            {
                                m_portsArray[i].Image = img;
                            }
                            else
                            {
                                m_portsArray[i].Image = img2;
                            }

                            ((cmpTDMPortLoopback)m_portsArray[i]).StateChanged(p_selectedState);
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
        /// gets the desired loopback table as selected by user according to changed ports 
        /// indication 
        /// </summary>
        /// <param name="p_loopbackTable"></param>
        public void GetLoopbackDesiredTable(out SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> p_loopbackTable)
        {
            // The out table is created before the try, so callers always receive a non-null table,
            // partly filled if a cast or an Add throws. The value 16 is only the initial capacity.
            p_loopbackTable = new SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback>(16);
            try
            {
                cmpTDMPortLoopback currentTDMPort;
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    currentTDMPort = (cmpTDMPortLoopback)m_portsArray[i];
                    // Only ports reporting IsDirty are added, keyed by position. Unlike the
                    // IsDirty property, disabled ports are not excluded. An empty table means no
                    // port reports IsDirty.
                    if (currentTDMPort.IsDirty)
                    {
                        p_loopbackTable.Add((GlobalConsts.eTrunkIndices)i, currentTDMPort.CurrentLoopbackState);
                    }
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }


        /// <summary>
        /// validates the requested loopback against the current state of each TDM port.
        /// </summary>
        /// <param name="p_loopbackTable">the a table of the current loopback according to TDM port index</param>
        /// <returns>the indices of the ports that failed validation</returns>
        public List<GlobalConsts.eTrunkIndices> ValidateLoopback(SortedList<GlobalConsts.eTrunkIndices, GlobalConsts.eLoopback> p_loopbackTable)
        {
            // The list is returned even when an exception stops the loop, so it may then hold only
            // the ports examined so far.
            List<GlobalConsts.eTrunkIndices> retVal = new List<GlobalConsts.eTrunkIndices>();

            try
            {
                bool isValid = true;
                cmpTDMPortLoopback currentTDMPort;
                // Only the indexes present in p_loopbackTable are checked, and each one must lie
                // within m_portsArray.
                foreach (GlobalConsts.eTrunkIndices index in p_loopbackTable.Keys)
                {
                    currentTDMPort = (cmpTDMPortLoopback)m_portsArray[(int)index];
                    // A pair passes if both the requested and the current state are Line, or if
                    // either one is Normal. Every other pair fails: for example table Reverse with
                    // port Line, table Line with port Reverse, Reverse with Reverse, or
                    // eLoopbackNone with Line.
                    if (p_loopbackTable[index] == GlobalConsts.eLoopback.eLoopbackLine &&
                        currentTDMPort.CurrentLoopbackState == GlobalConsts.eLoopback.eLoopbackLine)
                    {
                        isValid = true;
                    }
                    else if (p_loopbackTable[index] == GlobalConsts.eLoopback.eLoopbackNormal ||
                            currentTDMPort.CurrentLoopbackState == GlobalConsts.eLoopback.eLoopbackNormal)
                    {
                        isValid = true;
                    }
                    else
                    {
                        isValid = false;
                    }
                    if (!isValid)
                    {
                        retVal.Add(index);
                    }
                }

                return retVal;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return retVal;
            }
        }
        #endregion Methods

        #region Properties

        /// <summary>
        /// True as soon as any enabled port is dirty. Disabled ports never count, so changes on
        /// ports switched off by InitLoopbackValues are ignored.
        /// </summary>
        public override bool IsDirty
        {
            get
            {
                bool retVal = false;
                // The foreach casts every element, so every entry of m_portsArray must be a
                // cmpTDMPortLoopback, as addTDMPort creates.
                foreach (cmpTDMPortLoopback tdmPort in m_portsArray)
                {
                    if (tdmPort.Enabled && tdmPort.IsDirty)
                    {
                        retVal = true;
                        break;
                    }
                }

                return retVal;
            }
        }


        #endregion Properties
    }
}
