using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using System.Diagnostics;


namespace WmuxCommonCS
{
    /// <summary>
    /// Base of all port buttons. Tag must hold the port number as a boxed int, because sorting and
    /// image lookups cast it.
    /// </summary>
    public abstract class cmpTDMPort : CCheckBox ,IComparable<cmpTDMPort>
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components;

        /// <summary>
        /// the tooltip usedfor this checkbox
        /// </summary>
        protected ToolTip m_tooltip;
        /// <summary>
        /// dimension of a port in the monitor control, on the main frame
        /// </summary>
        internal const int PORT_WIDTH_MONITOR = 28;
        internal const int PORT_HEIGHT_MONITOR = 25;
        /// <summary>
        /// dimension of a port
        /// </summary>
        internal const int PORT_HEIGHT = 27;
        internal const int PORT_WIDTH = 35;
        /// <summary>
        /// the label showing the port number
        /// </summary>
        internal const int PORT_LABEL_HEIGHT = 12;

        //---------------------------------------------------------------------
        //  Properties
        //---------------------------------------------------------------------
        /// <summary>
        /// indicates wether the control has changed or not
        /// </summary>
        public abstract override bool IsDirty
        {
            // Each port kind decides what counts as a change.
            get;   
        }
        //---------------------------------------------------------------------
        //  Constructors
        //---------------------------------------------------------------------
        /// <summary>
        /// default ctor
        /// </summary>
        public cmpTDMPort()
        {
            InitializeComponent();
        }
        /// <summary>
        /// ctor with container
        /// </summary>
        /// <param name="container"></param>
        public cmpTDMPort(System.ComponentModel.IContainer container)
            : this()
        {
            container.Add(this);
        }

        /// <summary>
        /// Eventhandler zum "CheckedChanged" Event, welches das aussehen der Checkbox ändert.
        /// </summary>
        /// <param name="e"></param>
        protected override void OnCheckedChanged(EventArgs e)
        {
            // The base raises CheckedChanged before the colour is updated. Checked shows light
            // blue; Unchecked and Indeterminate both fall back to ControlDark.
            base.OnCheckedChanged(e);

            if (this.CheckState == CheckState.Checked)
            {
                this.BackColor = Color.LightSkyBlue;
            }
            else
                this.BackColor = SystemColors.ControlDark;
        }

        /// <summary>
        /// virtual handler for context menu click, this must be subclassed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        protected virtual void ContextMenuStrip_ItemClicked(object sender, ToolStripItemClickedEventArgs e)
        {
            
        }
        /// <summary>
        /// this method is called after the context menu is set
        /// </summary>
        internal void AddHandlers()
        {
            // Subscribes to whatever ContextMenuStrip is attached at call time. A strip assigned
            // later gets no handler, so call this after setting the menu.
            if (ContextMenuStrip != null)
            {
                // The delegate binds the virtual method, so the subclass override is the one that
                // runs.
                this.ContextMenuStrip.ItemClicked += new ToolStripItemClickedEventHandler(this.ContextMenuStrip_ItemClicked);
            }
        }
        /// <summary>
        /// this method must be called after deleting contextmenu
        /// </summary>
        internal void RemoveHandlers()
        {
            
            if (ContextMenuStrip != null)
            {
                // Must see the same strip as AddHandlers. Once the strip has been replaced, the
                // old one keeps its subscription.
                this.ContextMenuStrip.ItemClicked -= new ToolStripItemClickedEventHandler(this.ContextMenuStrip_ItemClicked);
            }
        }
        /// <summary>
        /// set the initial attributes of the base port
        /// appearance, color, alignment
        /// </summary>
        internal void InitPortBaseAttributes()
        {
            try
            {
                // Button appearance draws the checkbox as a toggle button. UseVisualStyleBackColor
                // must be false for BackColor to show.
                this.Appearance = System.Windows.Forms.Appearance.Button;
                this.BackColor = System.Drawing.SystemColors.ControlDark;
                this.CheckAlign = System.Drawing.ContentAlignment.MiddleCenter;
                // Docking left lines the ports up side by side from the left edge of the parent.
                this.Dock = System.Windows.Forms.DockStyle.Left;
                this.Font = new System.Drawing.Font("Microsoft Sans Serif", 7F, System.Drawing.FontStyle.Bold);
                this.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
                this.ImageAlign = System.Drawing.ContentAlignment.MiddleCenter;
                this.TextImageRelation = System.Windows.Forms.TextImageRelation.Overlay;
                this.UseVisualStyleBackColor = false;
                this.Capture = false;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        //---------------------------------------------------------------------
        //  Methods
        //---------------------------------------------------------------------
        /// <summary>
        /// to sort a port list according to the port number.
        /// tag saves the port number
        /// </summary>
        /// <param name="other"></param>
        /// <returns></returns>
        public int CompareTo(cmpTDMPort other)
        {
            // Orders by port number, e.g. tags 3, 1, 2 sort as 1, 2, 3. A Tag that is not a boxed
            // int throws InvalidCastException, and a null other throws NullReferenceException.
            return ((int)this.Tag).CompareTo((int)other.Tag);
        }
        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                    // components is always created by the constructor, so the tooltip is released
                    // here.
                    if (m_tooltip != null)
                    {
                        m_tooltip.RemoveAll();
                        m_tooltip.Dispose();

                        m_tooltip = null;
                    }
                }
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }
        #endregion
    }
}
