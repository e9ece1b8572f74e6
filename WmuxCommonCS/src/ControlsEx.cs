// Written for the build (no file of the project held them): the container controls that the
// designers of 025 (BraveRo), 011 and 026 create from WmuxCommonCS: GroupBoxEx, PanelEx,
// TableLayoutPanelEx (each with the context-help ID that the designers set, as UserControlEx has)
// and Line, the etched separator line of the dialogs' button bars; LabelGradient (a label on a
// two-colour gradient) and StatusBarEx (the status bar with a help topic) that 011's designers create.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    /// <summary>A group box that names its help topic (designers set ContextHelpID).</summary>
    public class GroupBoxEx : GroupBox, IContextHelp
    {
        private string m_contextHelpID;

        /// <summary>The help topic; the control's full type name when none is set.</summary>
        [DefaultValue(null)]
        public string ContextHelpID
        {
            get { return string.IsNullOrEmpty(m_contextHelpID) ? GetType().FullName : m_contextHelpID; }
            set { m_contextHelpID = value; }
        }
    }

    /// <summary>A panel that names its help topic (designers set ContextHelpID).</summary>
    public class PanelEx : Panel, IContextHelp
    {
        private string m_contextHelpID;

        [DefaultValue(null)]
        public string ContextHelpID
        {
            get { return string.IsNullOrEmpty(m_contextHelpID) ? GetType().FullName : m_contextHelpID; }
            set { m_contextHelpID = value; }
        }
    }

    /// <summary>A table layout panel that names its help topic (designers set ContextHelpID).</summary>
    public class TableLayoutPanelEx : TableLayoutPanel, IContextHelp
    {
        private string m_contextHelpID;

        [DefaultValue(null)]
        public string ContextHelpID
        {
            get { return string.IsNullOrEmpty(m_contextHelpID) ? GetType().FullName : m_contextHelpID; }
            set { m_contextHelpID = value; }
        }
    }

    /// <summary>A horizontal etched line across the control's width (a separator).</summary>
    public class Line : Control
    {
        public Line()
        {
            SetStyle(ControlStyles.Selectable, false);
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint | ControlStyles.UserPaint, true);
            TabStop = false;
        }

        protected override Size DefaultSize
        {
            get { return new Size(100, 2); }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            int y = Height / 2 - 1;
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, y, Width, y);
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, y + 1, Width, y + 1);
        }
    }

    /// <summary>A label drawn on a two-colour linear gradient (011 monitor and dialog headers).</summary>
    public class LabelGradient : Label
    {
        private Color m_colorOne = SystemColors.Control;
        private Color m_colorTwo = SystemColors.Control;
        private System.Drawing.Drawing2D.LinearGradientMode m_mode = System.Drawing.Drawing2D.LinearGradientMode.Horizontal;

        public LabelGradient()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
        }

        /// <summary>The colour at the start of the gradient.</summary>
        public Color GradientColorOne
        {
            get { return m_colorOne; }
            set { m_colorOne = value; Invalidate(); }
        }

        /// <summary>The colour at the end of the gradient.</summary>
        public Color GradientColorTwo
        {
            get { return m_colorTwo; }
            set { m_colorTwo = value; Invalidate(); }
        }

        /// <summary>The direction of the gradient.</summary>
        [DefaultValue(System.Drawing.Drawing2D.LinearGradientMode.Horizontal)]
        public System.Drawing.Drawing2D.LinearGradientMode GradientMode
        {
            get { return m_mode; }
            set { m_mode = value; Invalidate(); }
        }

        private Border3DStyle m_borderStyle = Border3DStyle.Flat;

        /// <summary>The 3D border drawn around the gradient (the designers set a Border3DStyle).</summary>
        [DefaultValue(Border3DStyle.Flat)]
        public new Border3DStyle BorderStyle
        {
            get { return m_borderStyle; }
            set { m_borderStyle = value; Invalidate(); }
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            if (Width <= 0 || Height <= 0)
            {
                base.OnPaintBackground(e);
                return;
            }
            using (var brush = new System.Drawing.Drawing2D.LinearGradientBrush(ClientRectangle, m_colorOne, m_colorTwo, m_mode))
            {
                e.Graphics.FillRectangle(brush, ClientRectangle);
            }
            ControlPaint.DrawBorder3D(e.Graphics, ClientRectangle, m_borderStyle);
        }
    }

    /// <summary>A status bar that names its help topic (designers set ContextHelpID).</summary>
    public class StatusBarEx : StatusBar, IContextHelp
    {
        private string m_contextHelpID;

        [DefaultValue(null)]
        public string ContextHelpID
        {
            get { return string.IsNullOrEmpty(m_contextHelpID) ? GetType().FullName : m_contextHelpID; }
            set { m_contextHelpID = value; }
        }
    }
}
