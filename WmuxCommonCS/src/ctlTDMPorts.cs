using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Collections;

namespace WmuxCommonCS
{
    /// <summary>
    /// Manage represantation of list that contain TDM Ports with number of trunks
    /// Usually both of TDM_E and TDM_T will use it.
    /// </summary>
    public abstract class ctlTDMPorts : UserControl
    {
        #region members

        /// <summary>
        /// Container for all TDM ports
        /// </summary>
        protected List<cmpTDMPort> m_portsArray;

        /// <summary>
        /// The handler that called for CheckChangedEvents for all ports in the list
        /// </summary>
        private CheckedChangedHandler m_checkedChangedHandler;

        /// <summary>
        /// Number of supported ports
        /// T1 = 24, E1 = 32.
        /// </summary>
        protected int m_supportedTrunksNumber;

        /// <summary>
        /// Indicat whether control is in read only mode
        /// </summary>
        private bool m_isReadOnly;

        #endregion

        #region constructors

        /// <summary>
        /// Default constructor, initialize control
        /// </summary>
        public ctlTDMPorts()
        {
            // The parameterless path builds the panels and an empty list but leaves the trunk
            // count at zero, so AddTDMPorts would create no ports until a count is set.
            this.InitializeComponent();
            m_portsArray = new List<cmpTDMPort>();
        }

        /// <summary>
        /// Constructor
        /// Control the design of the control
        /// Create TDM Ports of structure of 2 rows, when each row contians are half of the ports
        /// </summary>
        /// <param name="trunksNumber">Number of supported ports</param>
        public ctlTDMPorts(int p_trunksNumber)
            : this()
        {
            // Derived constructors size the control and create the ports from this value, so it
            // must be stored before they run. It should be even because ports are made in
            // top/bottom pairs.
            m_supportedTrunksNumber = p_trunksNumber;
        }

        #endregion

        #region init methods

        #region abstract methods

        /// <summary>
        /// Add new TDM port into matching objects (list and panel).
        /// </summary>
        /// <param name="p_panel">Panel that will contain the port</param>
        /// <param name="p_index">Index of the port</param>
        /// <param name="p_isTop">if set to <c>true</c> [is top].</param>
        protected abstract void addTDMPort(Panel p_panel, int p_index, bool p_isTop);

        #endregion

        #region virtual and Public methods

        /// <summary>
        /// Add TDM ports to control based on number of supported trunck
        /// </summary>
        protected void AddTDMPorts()
        {
            try
            {
                // Walks odd numbers downward from N-1 to 1. Each pass puts odd port i on the top
                // row and i+1 on the bottom, so 32 gives 31/32, 29/30, ..., 1/2. An odd count
                // never creates port 1.
                for (int i = m_supportedTrunksNumber - 1; i >= 1; i = i - 2)
                {
                    addTDMPort(pnlBottom, i + 1, false);
                    addTDMPort(pnlTop, i, true);
                    // Labels dock Left and are added highest number first. Left docking places the
                    // last-added control leftmost, so each row reads in ascending order.
                    AddTrunkIndex(pnlBottomLabel, (i + 1).ToString(), ContentAlignment.TopCenter);
                    AddTrunkIndex(pnlTopLabel, (i).ToString(), ContentAlignment.BottomCenter);
                }
                if (m_portsArray.Count > 0)
                {
                    // Ports were appended in descending order (32, 31, 30, ...). After the sort,
                    // list position i holds port i+1, and every bitmap method relies on bit i
                    // matching position i.
                    m_portsArray.Sort();    // for ascending order squence, by index
                }
            }
            catch (Exception e)
            {
                // Failures are logged, not rethrown, and any ports created so far stay in place.
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Add a trunk index numbers to the top of the TDM port
        /// </summary>
        /// <param name="p_index">Index to be added</param>
        /// <param name="p_textAlignment">The text alignment.</param>
        protected virtual void AddTrunkIndex(Panel p_panel, string p_index, ContentAlignment p_textAlignment)
        {
            try
            {
                Label label = new Label();
                InitLabelBaseAttributes(label);
                // 35 px is the port width used in addTDMPort, so each label lines up over its
                // port.
                label.Size = new System.Drawing.Size(35, 12);
                label.Text = p_index;
                label.TextAlign = p_textAlignment;
                p_panel.Controls.Add(label);
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Init label base attributes
        /// </summary>
        /// <param name="label">the label that need to set it base attributes</param>
        protected void InitLabelBaseAttributes(Label p_label)
        {
            p_label.Font = new Font("Tahoma", 6f);
            p_label.BorderStyle = BorderStyle.None;
            p_label.Dock = DockStyle.Left;
        }

        /// <summary>
        /// Remove all TDM Ports from the array and the panel
        /// </summary>
        protected void RemovePorts()
        {
            // Clears both port rows, both label rows and the list together, so the list never
            // points at ports that are no longer shown and AddTDMPorts can rebuild cleanly.
            if (pnlBottom.Controls.Count > 0)
            {
                pnlBottom.Controls.Clear();
            }
            if (pnlTop.Controls.Count > 0)
            {
                pnlTop.Controls.Clear();
            }
            if (pnlBottomLabel.Controls.Count > 0)
            {
                pnlBottomLabel.Controls.Clear();
            }
            if (pnlTopLabel.Controls.Count > 0)
            {
                pnlTopLabel.Controls.Clear();
            }
            if (m_portsArray.Count > 0)
            {
                m_portsArray.Clear();
            }
        }

        /// <summary>
        /// Init container controls according to the screen
        /// </summary>
        protected void InitContanerConrtols()
        {
            // Width is half the ports at 35 px each, so 32 trunks give 560 and 24 give 420. Height
            // is both label rows plus 62 for two 31-px port rows.
            this.Size = new Size((35 * m_supportedTrunksNumber) / 2, pnlTopLabel.Height + pnlBottomLabel.Height + 62);
            pnlTop.Size = new System.Drawing.Size(this.pnlTop.Width, 31);
            pnlBottom.Size = new System.Drawing.Size(this.pnlBottom.Width, 31);
        }

        #endregion

        #region Handler methods

        /// <summary>
        /// Add handler to the events generated by TDM Ports in the list
        /// </summary>
        /// <param name="p_checkChangedHandler">Handler for checkedChanged event to all ports</param>
        public void AddHandlers(CheckedChangedHandler p_checkChangedHandler)
        {
            try
            {
                // Each call adds one more subscription per port, so calling twice forwards every
                // change twice. Pair each AddHandlers with a RemoveHandlers.
                foreach (cmpTDMPort c in m_portsArray)
                {
                    c.CheckedChanged += new EventHandler(port_CheckedChanged);
                    c.AddHandlers();
                }
                // This is set only after subscribing, so events raised during the loop reach the
                // previously stored handler, or none.
                m_checkedChangedHandler = p_checkChangedHandler;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Remove handler from the events generated by TDM Ports in the list
        /// </summary>
        public void RemoveHandlers()
        {
            try
            {
                foreach (cmpTDMPort c in m_portsArray)
                {
                    // A new delegate for the same method and instance compares equal, so this
                    // removes one earlier subscription.
                    c.CheckedChanged -= new EventHandler(port_CheckedChanged);
                    c.RemoveHandlers();
                }
                // Clearing the handler also silences any subscriptions left over from repeated
                // AddHandlers calls.
                m_checkedChangedHandler = null;
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Checked changed event has been invoked
        /// Calls the correct handler for the event
        /// </summary>
        /// <param name="sender">The object that call the event</param>
        /// <param name="e">The args.</param>
        private void port_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // The handler is null before AddHandlers and after RemoveHandlers, and the event
                // is then dropped.
                if (m_checkedChangedHandler != null)
                {
                    m_checkedChangedHandler(sender, e);
                }
            }
            catch (Exception ec)
            {
                ErrorLogger.addToLog(ec.StackTrace, ec.Message);
            }
        }

        #endregion
        #endregion

        #region class methods

        /// <summary>
        /// Reset all checked TDM ports (Controller function).
        /// </summary>
        public void ResetPorts()
        {
            try
            {
                foreach (cmpTDMPort c in m_portsArray)
                {
                    c.CheckState = CheckState.Unchecked;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Set selected the ports whose bit is set in the services bitmap
        /// (use in several services controls like : Rx, clock,...)
        /// </summary>
        /// <param name="p_servicesBitmap">The services bitmap.</param>
        public void SelectMaxActivated(int p_servicesBitmap)
        {
            try
            {
                // Only ports whose bit is set get checked; a clear bit leaves the port as it is,
                // so call ResetPorts first for an exact match. Bit i drives port i+1, so bits 0
                // and 2 check ports 1 and 3.
                BitArray activeBitMap = GlobalMethods.convertIntToBitArray(p_servicesBitmap);
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    if (activeBitMap[i])
                        m_portsArray[i].Checked = activeBitMap[i];
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Set contexmenu to each TDM ports
        /// </summary>
        /// <param name="p_contextMenu">The contextMenu that generated by the UI.</param>
        public void SetContextMenu(ContextMenuStrip p_contextMenu)
        {
            try
            {
                cmpTDMPort port;
                for (int i = 0; i < m_portsArray.Count; i++)
                {
                    port = m_portsArray[i];
                    // Disabled ports, such as unlicensed ones, get no menu, so apply this after
                    // enabling or disabling ports.
                    if (port.Enabled)
                        port.ContextMenuStrip = p_contextMenu;
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        /// <summary>
        /// Select first number of brighter buttons and clear others
        /// </summary>
        /// <param name="p_number">number of buttons to select</param>
        public void SelectFirstN(int p_number)
        {
            try
            {
                // Unchecks from the end down to p_number, then checks the first p_number. With 32
                // ports and p_number 4, ports 1-4 end up checked and 5-32 cleared. A p_number
                // above the port count stops with a logged error once every port is checked.
                if (m_portsArray.Count > 0)
                {
                    //Clear all Bright buttons
                    for (int i = m_portsArray.Count - 1; i >= p_number; i--)
                    {
                        m_portsArray[i].CheckState = CheckState.Unchecked;
                    }
                    //Set Bright button
                    for (int i = 0; i < p_number; i++)
                    {
                        m_portsArray[i].CheckState = CheckState.Checked;
                    }
                }
            }
            catch (Exception e)
            {
                ErrorLogger.addToLog(e.StackTrace, e.Message);
            }
        }

        #endregion
        #region Properties

        #region Public Properties

        /// <summary>
        /// Get the number of the selected Ports
        /// </summary>
        public int CheckedPortsNumber
        {
            get
            {
                int counter = 0;
                foreach (cmpTDMPort p in m_portsArray)
                {
                    // Only Checked counts; Indeterminate ports are left out.
                    if (p.CheckState == CheckState.Checked)
                        counter++;
                }
                return counter;
            }
        }

        /// <summary>
        /// Sets a value indicating whether this <see cref="ctlTDMPorts"/> is enabled.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if enabled; otherwise, <c>false</c>.
        /// </value>
        public new bool Enabled
        {
            set
            {
                // Read-only always wins, so the port rows stay disabled whatever value is passed.
                // Setting IsReadOnly alone changes nothing on screen until Enabled is set again.
                // Label rows are never touched. This hides Control.Enabled, so it takes effect
                // only through a ctlTDMPorts reference.
                if (m_isReadOnly == false)
                {
                    this.pnlBottom.Enabled = value;
                    this.pnlTop.Enabled = value;
                }
                else
                {
                    this.pnlBottom.Enabled = false;
                    this.pnlTop.Enabled = false;
                }
            }
        }

        /// <summary>
        /// Gets or sets a value indicating whether is ReadOnly mode
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is read only; otherwise, <c>false</c>.
        /// </value>
        public bool IsReadOnly
        {
            get { return m_isReadOnly; }
            set
            {
                m_isReadOnly = value;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this instance is dirty.
        /// </summary>
        /// <value>
        /// 	<c>true</c> if this instance is dirty; otherwise, <c>false</c>.
        /// </value>
        public abstract bool IsDirty
        {
            get;
        }

        #endregion

        #endregion
        #region Dispose
        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
                // The port controls sit inside the panels, and base.Dispose disposes them with the
                // other child controls.
                if(m_portsArray != null)
                {
                    m_portsArray.Clear();
                    m_portsArray = null;
                }
            }
            base.Dispose(disposing);
        }
        #endregion
        #region Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.pnlPorts = new System.Windows.Forms.Panel();
            this.pnlBottom = new System.Windows.Forms.Panel();
            this.pnlBottomLabel = new System.Windows.Forms.Panel();
            this.pnlTop = new System.Windows.Forms.Panel();
            this.pnlTopLabel = new System.Windows.Forms.Panel();
            this.pnlPorts.SuspendLayout();
            this.SuspendLayout();
            // 
            // pnlPorts
            // 
            this.pnlPorts.AutoSize = true;
            this.pnlPorts.Controls.Add(this.pnlBottom);
            this.pnlPorts.Controls.Add(this.pnlBottomLabel);
            this.pnlPorts.Controls.Add(this.pnlTop);
            this.pnlPorts.Controls.Add(this.pnlTopLabel);
            this.pnlPorts.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlPorts.Location = new System.Drawing.Point(0, 0);
            this.pnlPorts.Name = "pnlPorts";
            this.pnlPorts.Size = new System.Drawing.Size(238, 89);
            this.pnlPorts.TabIndex = 0;
            // 
            // pnlBottom
            // 
            this.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBottom.Location = new System.Drawing.Point(0, 46);
            this.pnlBottom.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.pnlBottom.Name = "pnlBottom";
            this.pnlBottom.Size = new System.Drawing.Size(238, 26);
            this.pnlBottom.TabIndex = 17;
            // 
            // pnlBottomLabel
            // 
            this.pnlBottomLabel.Dock = System.Windows.Forms.DockStyle.Bottom;
            this.pnlBottomLabel.Location = new System.Drawing.Point(0, 72);
            this.pnlBottomLabel.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.pnlBottomLabel.Name = "pnlBottomLabel";
            this.pnlBottomLabel.Size = new System.Drawing.Size(238, 17);
            this.pnlBottomLabel.TabIndex = 18;
            // 
            // pnlTop
            // 
            this.pnlTop.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTop.Location = new System.Drawing.Point(0, 17);
            this.pnlTop.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.pnlTop.Name = "pnlTop";
            this.pnlTop.Size = new System.Drawing.Size(238, 26);
            this.pnlTop.TabIndex = 16;
            // 
            // pnlTopLabel
            // 
            this.pnlTopLabel.Dock = System.Windows.Forms.DockStyle.Top;
            this.pnlTopLabel.Location = new System.Drawing.Point(0, 0);
            this.pnlTopLabel.Margin = new System.Windows.Forms.Padding(3, 1, 3, 1);
            this.pnlTopLabel.Name = "pnlTopLabel";
            this.pnlTopLabel.Size = new System.Drawing.Size(238, 17);
            this.pnlTopLabel.TabIndex = 17;
            // 
            // ctlTDMPorts
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.Controls.Add(this.pnlPorts);
            this.Name = "ctlTDMPorts";
            this.Size = new System.Drawing.Size(238, 89);
            this.pnlPorts.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion 
    
        /// <summary>
        /// Required designer variable.
        /// </summary>
        protected System.ComponentModel.IContainer components;
        private Panel pnlPorts;
        protected Panel pnlTop;
        protected Panel pnlBottom;
        protected Panel pnlBottomLabel;
        protected Panel pnlTopLabel;
    }
}
