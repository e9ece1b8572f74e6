// Written for the build (no file of the project held them): the container controls that the
// designers of 025 (BraveRo), 011 and 026 create from WmuxCommonCS: GroupBoxEx, PanelEx,
// TableLayoutPanelEx (each with the context-help ID that the designers set, as UserControlEx has)
// and Line, the etched separator line of the dialogs' button bars.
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
}
