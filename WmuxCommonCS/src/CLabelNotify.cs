/*
 * Label that shows a 16x16 notification icon at its middle left and its text, with seven leading
 * spaces, at its bottom left. The icon comes from resources embedded in the assembly: the
 * information icon in the constructor, and later whichever icon NotificatinIcon picks. The tooltip
 * with TooltipText is attached on hover when the label was built with p_withTooltip true, or on
 * mouse move once AddTooltipEvent has been called. An empty TooltipText attaches nothing.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using System.Windows.Forms;

using WmuxCommonCS;

namespace WmuxCommonCS
{
    /// <summary>
    /// standard label extended with close button to close a pannel
    /// </summary>
    public class CLabelNotify : Label
    {
        //---------------------------------------------------------------------
        //  Constructor
        //---------------------------------------------------------------------
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.Container components = null;

        /// <summary>
        /// Designer constructor. It chains through the parameterless one to this(false), so labels
        /// built this way get no MouseHover tooltip hook.
        /// </summary>
        public CLabelNotify(System.ComponentModel.IContainer container) : this()
        {
            container.Add(this);
        }

        /// <summary>
        /// attributes
        /// </summary>
        private System.Windows.Forms.ToolTip m_tooltip;
        private string m_tooltipText = string.Empty;

        /// <summary>
        /// Seven spaces that the Text setter puts in front of every value.
        /// </summary>
        private const string LABEL_SPACE = "       ";

        public CLabelNotify() :this(false)
        {
        }

        public CLabelNotify(bool p_withTooltip)
        {
            //
            // Required for Windows Form Designer support
            //
            this.InitializeComponent();
            // If loading or converting the icon fails, the failure is only logged, and the font
            // and alignments below are still applied.
            try
            {
                // The icon is read at 16x16 from the embedded resource stream and copied to a
                // bitmap, so the Icon itself can be disposed right after.
                Icon l_icon = new Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("WmuxCommonCS.Modules.Resources.Icons.Information16.ico"), 16, 16);
                this.Image = l_icon.ToBitmap();
                if (p_withTooltip)
                {
                    this.MouseHover += new EventHandler(this.CLabelNotify_MouseHover);
                }

                if (l_icon != null)
                {
                    l_icon.Dispose();
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            
            this.Font = new Font("Microsoft Sans Serif", 8.25F, FontStyle.Italic, GraphicsUnit.Point, ((Byte)(177)));
            this.ImageAlign = ContentAlignment.MiddleLeft;
            this.TextAlign = ContentAlignment.BottomLeft;

        }

        /// <summary>
        /// clean up any resources being used.
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                // Removes the MouseMove subscription that AddTooltipEvent may have made. The
                // MouseHover subscription from the constructor stays.
                this.MouseMove -= new MouseEventHandler(this.CLabelNotify_MouseHover);
                
                if (!(components == null))
                {
                    components.Dispose();
                }

                // The tooltip created in InitializeComponent is cleared and disposed. The field is
                // then nulled, so a second Dispose skips this block.
                if (this.m_tooltip != null)
                {
                    this.m_tooltip.RemoveAll();

                    this.m_tooltip.Dispose();
                    this.m_tooltip = null;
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
            components = new System.ComponentModel.Container();
            this.m_tooltip = new ToolTip();
        }
        #endregion

        //---------------------------------------------------------------------
        //  Methods
        //---------------------------------------------------------------------
        public override string Text
        {
            get
            {
                return base.Text ;
            }
            // For example, "Done" is stored as seven spaces plus "Done", and a null value stores
            // just the seven spaces.
            set
            {
                // The getter returns the padded text (the label paints and measures it), so a
                // value that already starts with the padding is not padded again.
                base.Text = value != null && value.StartsWith(LABEL_SPACE) ? value : LABEL_SPACE + value;
            }
        }

        /// <summary>
        /// must be called when a tooltip is needed
        /// </summary>
        public void AddTooltipEvent()
        {
            // Removing before adding keeps a single subscription, however many times this is
            // called.
            this.MouseMove -= new MouseEventHandler(this.CLabelNotify_MouseHover);
            this.MouseMove += new MouseEventHandler(this.CLabelNotify_MouseHover);
        }

        private void CLabelNotify_MouseHover(object sender, EventArgs e)
        {
            try
            {
                // Assigns the text to the tooltip on each hover or move. A null TooltipText makes
                // Equals throw, and the exception is caught and logged.
                if (!m_tooltipText.Equals(string.Empty))
                {
                    this.m_tooltip.SetToolTip(this, m_tooltipText);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        /// <summary>
        /// set the notification icon
        /// </summary>
        public GlobalConsts.eNotifyIcon NotificatinIcon
        {
            // Write-only. Information and Warning load the matching embedded icon, None clears the
            // image, and any other value leaves the image unchanged.
            set
            {
                Icon l_icon = null;
                switch (value)
                {
                    case GlobalConsts.eNotifyIcon.Information:
                        {
                            l_icon = new Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("WmuxCommonCS.Modules.Resources.Icons.Information16.ico"), 16, 16);
                            this.Image = l_icon.ToBitmap();
                            break;
                        }
                    case GlobalConsts.eNotifyIcon.Warning:
                        {
                            l_icon = new Icon(Assembly.GetExecutingAssembly().GetManifestResourceStream("WmuxCommonCS.Modules.Resources.Icons.Warning16.ico"), 16, 16);
                            this.Image = l_icon.ToBitmap();
                            break;
                        }
                    case GlobalConsts.eNotifyIcon.None :
                        {
                            this.Image = null;
                            break;
                        }
                }
                
                // Only the icon is disposed here; the bitmap made from it stays as the label's
                // Image.
                if (l_icon != null)
                {
                    l_icon.Dispose();
                }
            }
        }

        /// <summary>
        /// set the tooltip text
        /// </summary>
        public string TooltipText
        {
            get
            {
                return m_tooltipText;
            }
            // The new text takes effect at the next hover or move that runs the handler, not
            // immediately.
            set
            {
                this.m_tooltipText = value;
            }
        }
    }
}
