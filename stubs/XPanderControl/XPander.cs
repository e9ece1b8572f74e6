// Stands in for XPanderControl.XPander (the XPanderControl library): a panel with a caption bar
// of CaptionHeight pixels; a click on the caption collapses the panel to its caption or expands it
// again, raising XPanderCollapsed / XPanderExpanded.
using System.ComponentModel;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace XPanderControl
{
    public delegate void XPanderEventHandler(XPander x);

    public class XPander : Panel
    {
        private int m_captionHeight = 25;
        private string m_captionText = string.Empty;
        private Font m_captionFont;
        private Color m_captionColor = SystemColors.InactiveCaption;
        private Color m_captionTextColor = SystemColors.ActiveCaptionText;
        private Color m_captionTextHighlightColor = SystemColors.HighlightText;
        private bool m_collapsed;
        private int m_expandedHeight;
        private bool m_mouseOverCaption;

        public event XPanderEventHandler XPanderExpanded;
        public event XPanderEventHandler XPanderCollapsed;

        public XPander()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Padding = new Padding(0, m_captionHeight, 0, 0);
        }

        [DefaultValue(25)]
        public int CaptionHeight
        {
            get { return m_captionHeight; }
            set { m_captionHeight = value; Invalidate(); }
        }

        [DefaultValue("")]
        public string CaptionText
        {
            get { return m_captionText; }
            set { m_captionText = value ?? string.Empty; Invalidate(); }
        }

        public Font CaptionFont
        {
            get { return m_captionFont ?? Font; }
            set { m_captionFont = value; Invalidate(); }
        }

        public Color CaptionColor
        {
            get { return m_captionColor; }
            set { m_captionColor = value; Invalidate(); }
        }

        public Color CaptionTextColor
        {
            get { return m_captionTextColor; }
            set { m_captionTextColor = value; Invalidate(); }
        }

        public Color CaptionTextHighlightColor
        {
            get { return m_captionTextHighlightColor; }
            set { m_captionTextHighlightColor = value; Invalidate(); }
        }

        private void Collapse()
        {
            if (m_collapsed) return;
            m_expandedHeight = Height;
            m_collapsed = true;
            Height = m_captionHeight;
            XPanderEventHandler handler = XPanderCollapsed;
            if (handler != null) handler(this);
        }

        private void Expand()
        {
            if (!m_collapsed) return;
            m_collapsed = false;
            if (m_expandedHeight > m_captionHeight) Height = m_expandedHeight;
            XPanderEventHandler handler = XPanderExpanded;
            if (handler != null) handler(this);
        }

        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Y < m_captionHeight)
            {
                if (m_collapsed) Expand(); else Collapse();
            }
        }

        protected override void OnMouseMove(MouseEventArgs e)
        {
            base.OnMouseMove(e);
            bool over = e.Y < m_captionHeight;
            if (over != m_mouseOverCaption)
            {
                m_mouseOverCaption = over;
                Invalidate(new Rectangle(0, 0, Width, m_captionHeight));
            }
        }

        protected override void OnMouseLeave(System.EventArgs e)
        {
            base.OnMouseLeave(e);
            if (m_mouseOverCaption)
            {
                m_mouseOverCaption = false;
                Invalidate(new Rectangle(0, 0, Width, m_captionHeight));
            }
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle caption = new Rectangle(0, 0, Width, m_captionHeight);
            if (caption.Width <= 0 || caption.Height <= 0) return;
            using (Brush back = new LinearGradientBrush(caption, Color.White, m_captionColor, LinearGradientMode.Horizontal))
            {
                e.Graphics.FillRectangle(back, caption);
            }
            Color textColor = m_mouseOverCaption ? m_captionTextHighlightColor : m_captionTextColor;
            TextRenderer.DrawText(e.Graphics, (m_collapsed ? "+ " : "- ") + m_captionText, CaptionFont, caption, textColor,
                TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        }
    }
}
