// Stands in for XPanderControl.XPanderList (the XPanderControl library): a panel with a gradient
// background (BackColorLight to BackColorDark) that stacks the XPanders put into it from the top,
// each below the one before, also when one collapses or expands.
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Windows.Forms;

namespace XPanderControl
{
    public class XPanderList : Panel
    {
        private Color m_backColorLight = SystemColors.ControlLightLight;
        private Color m_backColorDark = SystemColors.ControlDark;

        public XPanderList()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
        }

        public Color BackColorLight
        {
            get { return m_backColorLight; }
            set { m_backColorLight = value; Invalidate(); }
        }

        public Color BackColorDark
        {
            get { return m_backColorDark; }
            set { m_backColorDark = value; Invalidate(); }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is XPander) e.Control.SizeChanged += Child_SizeChanged;
            StackXPanders();
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            e.Control.SizeChanged -= Child_SizeChanged;
            StackXPanders();
        }

        private void Child_SizeChanged(object sender, System.EventArgs e)
        {
            StackXPanders();
        }

        private void StackXPanders()
        {
            int top = 0;
            foreach (Control c in Controls)
            {
                XPander x = c as XPander;
                if (x == null || !x.Visible) continue;
                x.SetBounds(0, top, ClientSize.Width, x.Height);
                top += x.Height;
            }
        }

        protected override void OnResize(System.EventArgs e)
        {
            base.OnResize(e);
            StackXPanders();
        }

        protected override void OnPaintBackground(PaintEventArgs e)
        {
            Rectangle r = ClientRectangle;
            if (r.Width <= 0 || r.Height <= 0)
            {
                base.OnPaintBackground(e);
                return;
            }
            using (Brush b = new LinearGradientBrush(r, m_backColorLight, m_backColorDark, LinearGradientMode.Horizontal))
            {
                e.Graphics.FillRectangle(b, r);
            }
        }
    }
}
