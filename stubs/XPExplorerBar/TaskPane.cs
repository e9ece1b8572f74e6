// Stands in for XPExplorerBar.TaskPane (the XPExplorerBar library): a scrolling pane that stacks
// its Expandos from the top, each below the one before, also when one collapses or expands.
using System.ComponentModel;
using System.Windows.Forms;

namespace XPExplorerBar
{
    public class TaskPane : Panel, ISupportInitialize
    {
        private const int GAP = 8;
        private readonly ExpandoCollection m_expandos;

        public TaskPane()
        {
            m_expandos = new ExpandoCollection(this);
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ExpandoCollection Expandos
        {
            get { return m_expandos; }
        }

        public void BeginInit() { }

        public void EndInit()
        {
            StackExpandos();
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            if (e.Control is Expando) e.Control.SizeChanged += Expando_SizeChanged;
            StackExpandos();
        }

        protected override void OnControlRemoved(ControlEventArgs e)
        {
            base.OnControlRemoved(e);
            e.Control.SizeChanged -= Expando_SizeChanged;
            StackExpandos();
        }

        private void Expando_SizeChanged(object sender, System.EventArgs e)
        {
            StackExpandos();
        }

        private void StackExpandos()
        {
            int top = GAP + AutoScrollPosition.Y;
            foreach (Control c in Controls)
            {
                Expando x = c as Expando;
                if (x == null || !x.Visible) continue;
                x.SetBounds(GAP, top, ClientSize.Width - 2 * GAP, x.Height);
                top += x.Height + GAP;
            }
        }

        /// <summary>The Expandos of a pane: what is added goes into the pane's controls.</summary>
        public class ExpandoCollection
        {
            private readonly TaskPane m_owner;

            internal ExpandoCollection(TaskPane p_owner)
            {
                m_owner = p_owner;
            }

            public void AddRange(Expando[] p_expandos)
            {
                m_owner.Controls.AddRange(p_expandos);
            }
        }
    }
}
