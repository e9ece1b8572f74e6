// Stands in for XPExplorerBar.Expando (the XPExplorerBar library): a group with a title bar
// (Text, TitleImage) over its Items; a click on the title bar collapses the group to its title or
// expands it to ExpandedHeight again.
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace XPExplorerBar
{
    public class Expando : Panel, ISupportInitialize
    {
        private const int TITLE_HEIGHT = 25;
        private int m_expandedHeight = 100;
        private Image m_titleImage;
        private bool m_collapsed;
        private readonly ItemCollection m_items;

        public Expando()
        {
            SetStyle(ControlStyles.ResizeRedraw | ControlStyles.OptimizedDoubleBuffer, true);
            Padding = new Padding(0, TITLE_HEIGHT, 0, 0);
            m_items = new ItemCollection(this);
        }

        /// <summary>The controls of the group (kept in the group's Controls).</summary>
        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ItemCollection Items
        {
            get { return m_items; }
        }

        [DefaultValue(100)]
        public int ExpandedHeight
        {
            get { return m_expandedHeight; }
            set
            {
                m_expandedHeight = value;
                if (!m_collapsed) Height = value;
            }
        }

        public Image TitleImage
        {
            get { return m_titleImage; }
            set { m_titleImage = value; Invalidate(); }
        }

        [Browsable(true)]
        public override string Text
        {
            get { return base.Text; }
            set { base.Text = value; Invalidate(); }
        }

        /// <summary>
        /// Empty in this stub. The library's Expando marks itself as initialising here and, in
        /// EndInit, lays out its items and works out its heights.
        /// </summary>
        public void BeginInit() { }

        public void EndInit() { }

        /// <summary>
        /// The collapse here happens at once, with no animation and no StateChanged event. The
        /// library's Expando can animate the change and raises StateChanged.
        /// </summary>
        protected override void OnMouseClick(MouseEventArgs e)
        {
            base.OnMouseClick(e);
            if (e.Y >= TITLE_HEIGHT) return;
            m_collapsed = !m_collapsed;
            Height = m_collapsed ? TITLE_HEIGHT : m_expandedHeight;
            foreach (Control c in Controls) c.Visible = !m_collapsed;
            Invalidate();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            Rectangle title = new Rectangle(0, 0, Width, TITLE_HEIGHT);
            if (title.Width <= 0) return;
            using (Brush b = new SolidBrush(SystemColors.ActiveCaption))
            {
                e.Graphics.FillRectangle(b, title);
            }
            int x = 4;
            if (m_titleImage != null)
            {
                e.Graphics.DrawImage(m_titleImage, new Rectangle(x, 2, TITLE_HEIGHT - 4, TITLE_HEIGHT - 4));
                x += TITLE_HEIGHT;
            }
            TextRenderer.DrawText(e.Graphics, (m_collapsed ? "+ " : "- ") + Text, Font,
                new Rectangle(x, 0, Width - x, TITLE_HEIGHT), SystemColors.ActiveCaptionText,
                TextFormatFlags.Left | TextFormatFlags.VerticalCenter | TextFormatFlags.EndEllipsis);
        }

        /// <summary>The items of an Expando: what is added goes into the Expando's controls.</summary>
        public class ItemCollection
        {
            private readonly Expando m_owner;

            internal ItemCollection(Expando p_owner)
            {
                m_owner = p_owner;
            }

            public void AddRange(Control[] p_controls)
            {
                m_owner.Controls.AddRange(p_controls);
            }
        }
    }
}
