using System;
using WmuxCommonCS.Properties;

namespace WmuxCommonCS
{
    /// <summary>
    /// Manage TDM Ports that contain several services
    /// </summary>
    public class ctlTDMPortsServices : ctlTDMPorts
    {
        #region constructors

        /// <summary>
        /// Constructor
        /// Control the design of the control
        /// Create TDM Ports of structure of 2 rows, when each row contians are half of the ports
        /// </summary>
        /// <param name="trunksNumber">Number of supported ports</param>
        public ctlTDMPortsServices(int p_trunksNumber)
            :
            base(p_trunksNumber)
        {
            // Sizing runs before port creation, and both read the trunk count the base constructor
            // has just stored.
            this.InitContanerConrtols();
            this.AddTDMPorts();
        }

        #endregion

        #region Public methods

        /// <summary>
        /// Get the selected services (Called by Controller)
        /// </summary>
        /// <returns>selected services value</returns>
        public int GetSelectedServices()
        {
            int selectedServicesValue = 0;

            try
            {
                // Bit i takes the check state of list position i, which is port i+1. An int holds
                // up to 32 bits, enough for the 32 E1 ports. Returns 0 if anything fails.
                System.Collections.BitArray selectedServices = new System.Collections.BitArray(m_portsArray.Count);
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    selectedServices[i] = m_portsArray[i].Checked;
                }

                selectedServicesValue = GlobalMethods.convertBitArrayToInt(selectedServices);

                return selectedServicesValue;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return selectedServicesValue;
            }
        }

        /// <summary>
        /// Select active media services
        /// </summary>
        /// <param name="p_servicesBitmap">The list of services bitmap.</param>
        /// <param name="p_isFirstTime">if set to <c>true</c> [is first time].</param>
        public void SelectActiveServices(int p_servicesBitmap, bool p_isFirstTime)
        {
            try
            {
                // Unlike SelectMaxActivated, this also unchecks ports whose bit is off. On first
                // load it also passes each port's bit to UpdateInitialValue.
                System.Collections.BitArray activeServices = GlobalMethods.convertIntToBitArray(p_servicesBitmap);
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    m_portsArray[i].Checked = activeServices[i];
                    if (p_isFirstTime)
                        m_portsArray[i].UpdateInitialValue(activeServices[i]);
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Disable any port that is outside the range (out of license)
        /// </summary>
        /// <param name="p_licensePortsNum">The licence number of ports.</param>
        public void DisableUnLicensePorts(int p_licensePortsNum)
        {
            try
            {
                // Disables list positions from p_licensePortsNum upward, so a license of 8 on 32
                // ports disables ports 9-32. It never re-enables a port, and 0 disables them all.
                for (int i = m_portsArray.Count - 1; i >= p_licensePortsNum; i--)
                {
                    m_portsArray[i].Enabled = false;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #endregion

        #region Virtual methods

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
                cmpTDMPortServices port = new cmpTDMPortServices(this.components);
                p_panel.Controls.Add(port);
                port.InitPortBaseAttributes();
                port.Size = new System.Drawing.Size(35, 27);
                if (p_isTop)
                {
                    // Top-row ports use the base image and bottom-row ports use its _R variant.
                    port.Image = (System.Drawing.Image)Resources.port_Base.ToBitmap();
                }
                else
                {
                    port.Image = (System.Drawing.Image)Resources.port_Base_R.ToBitmap();
                }
                // Tab order follows the port number, not the creation order, which runs from the
                // highest port down.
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
                // Any changed port counts, disabled ones included.
                foreach (cmpTDMPortServices port in m_portsArray)
                {
                    if (port.IsDirty)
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
