// Written for the build (no file of the project held it): BraveRo.ListViewEmbedded, a details list
// view that hosts controls in its cells (the radio buttons of CListViewRadio, the progress bars of
// frmGetDiagnostics). Each embedded control is laid over the bounds of its cell whenever the list
// paints, so it follows scrolling, column widths and row changes.
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace BraveRo
{
    /// <summary>
    /// Each embedded control is kept with its cell and dock in m_embedded. Its bounds are worked
    /// out again from the current item and column geometry on every paint, resize or column-width
    /// change, rather than being fixed when it is added.
    /// </summary>
    public class ListViewEmbedded : ListView
    {
        private const int WM_PAINT = 0x000F;

        /// <summary>
        /// One hosted control and its cell. Column and Row are indexes into Columns and Items, so
        /// they point at a different item once rows are inserted or removed before it.
        /// </summary>
        private class EmbeddedControl
        {
            public Control Control;
            public int Column;
            public int Row;
            public DockStyle Dock;
        }

        private readonly List<EmbeddedControl> m_embedded = new List<EmbeddedControl>();

        public ListViewEmbedded()
        {
            // Cell bounds are built from row bounds plus column widths, which only match the
            // layout in Details view.
            View = View.Details;
        }

        /// <summary>When true, the user cannot change the widths of the columns.</summary>
        [DefaultValue(false)]
        public bool LockColumnSize { get; set; }

        public void AddEmbeddedControl(Control p_control, int p_column, int p_row)
        {
            AddEmbeddedControl(p_control, p_column, p_row, DockStyle.Fill);
        }

        /// <summary>Puts the control into cell (column, row); Fill covers the cell, other docks keep the
        /// control's width or height at that side of the cell.</summary>
        public void AddEmbeddedControl(Control p_control, int p_column, int p_row, DockStyle p_dock)
        {
            if (p_control == null) throw new System.ArgumentNullException("p_control");
            // The cell must exist when the control is added. Later removal of rows or columns only
            // hides the control, in PlaceControls.
            if (p_column < 0 || p_column >= Columns.Count) throw new System.ArgumentOutOfRangeException("p_column");
            if (p_row < 0 || p_row >= Items.Count) throw new System.ArgumentOutOfRangeException("p_row");

            m_embedded.Add(new EmbeddedControl { Control = p_control, Column = p_column, Row = p_row, Dock = p_dock });
            // The handler is attached here and detached in RemoveEmbeddedControl, so a click on
            // the hosted control selects its row.
            p_control.Click += EmbeddedControl_Click;
            Controls.Add(p_control);
            PlaceControls();
        }

        public void RemoveEmbeddedControl(Control p_control)
        {
            if (p_control == null) return;
            // The loop runs backwards so RemoveAt does not shift an unvisited entry into the slot
            // just checked. Every entry for this control is dropped, not only the first.
            for (int i = m_embedded.Count - 1; i >= 0; i--)
            {
                if (m_embedded[i].Control == p_control)
                {
                    p_control.Click -= EmbeddedControl_Click;
                    Controls.Remove(p_control);
                    m_embedded.RemoveAt(i);
                }
            }
        }

        /// <summary>The control in cell (column, row), or null.</summary>
        public Control GetEmbeddedControl(int p_column, int p_row)
        {
            foreach (EmbeddedControl ec in m_embedded)
            {
                // The first entry added for that cell wins if several controls share it.
                if (ec.Column == p_column && ec.Row == p_row) return ec.Control;
            }
            return null;
        }

        private void EmbeddedControl_Click(object sender, System.EventArgs e)
        {
            // A click on an embedded control selects its row.
            foreach (EmbeddedControl ec in m_embedded)
            {
                if (ec.Control == sender && ec.Row < Items.Count)
                {
                    Items[ec.Row].Selected = true;
                    Items[ec.Row].Focused = true;
                }
            }
        }

        /// <summary>
        /// The x offset is the row's left edge plus the widths of all earlier columns, in column
        /// order. Example: widths 100, 80 and 60 with the row at Left 0 give column 2 an x of 180
        /// and a width of 60. The height and top come from the item's Bounds.
        /// </summary>
        private Rectangle GetCellBounds(int p_column, int p_row)
        {
            Rectangle row = Items[p_row].Bounds;
            int x = row.Left;
            for (int i = 0; i < p_column && i < Columns.Count; i++) x += Columns[i].Width;
            return new Rectangle(x, row.Top, Columns[p_column].Width, row.Height);
        }

        protected void PlaceControls()
        {
            foreach (EmbeddedControl ec in m_embedded)
            {
                // A control whose row or column no longer exists is hidden instead of being left
                // over another cell.
                if (ec.Row >= Items.Count || ec.Column >= Columns.Count)
                {
                    ec.Control.Visible = false;
                    continue;
                }
                Rectangle cell = GetCellBounds(ec.Column, ec.Row);
                // Fill, and any dock not listed, keeps the whole cell.
                switch (ec.Dock)
                {
                    case DockStyle.Left:
                        cell.Width = System.Math.Min(ec.Control.Width, cell.Width);
                        break;
                    // The control keeps its own width, capped to the cell, and is flushed right.
                    // Example: a 40-wide control in a cell at x 180 and width 60 gets x 200 and
                    // width 40.
                    case DockStyle.Right:
                        int w = System.Math.Min(ec.Control.Width, cell.Width);
                        cell.X = cell.Right - w;
                        cell.Width = w;
                        break;
                    case DockStyle.Top:
                        cell.Height = System.Math.Min(ec.Control.Height, cell.Height);
                        break;
                    case DockStyle.Bottom:
                        int h = System.Math.Min(ec.Control.Height, cell.Height);
                        cell.Y = cell.Bottom - h;
                        cell.Height = h;
                        break;
                    case DockStyle.None:
                        cell.Size = new Size(System.Math.Min(ec.Control.Width, cell.Width), System.Math.Min(ec.Control.Height, cell.Height));
                        break;
                }
                // Bounds are written only when they differ, so a paint with an unchanged layout
                // does not move the control again.
                if (ec.Control.Bounds != cell) ec.Control.Bounds = cell;
                ec.Control.Visible = true;
            }
        }

        protected override void OnColumnWidthChanging(ColumnWidthChangingEventArgs e)
        {
            if (LockColumnSize)
            {
                // The change is cancelled and the width is also reset to the current one, so a
                // locked column keeps its width.
                e.Cancel = true;
                e.NewWidth = Columns[e.ColumnIndex].Width;
            }
            base.OnColumnWidthChanging(e);
        }

        protected override void OnColumnWidthChanged(ColumnWidthChangedEventArgs e)
        {
            base.OnColumnWidthChanged(e);
            PlaceControls();
        }

        protected override void OnResize(System.EventArgs e)
        {
            base.OnResize(e);
            PlaceControls();
        }

        protected override void WndProc(ref Message m)
        {
            // Placement runs before the base class handles WM_PAINT, so controls follow scrolling,
            // which moves item bounds without raising any of the other events.
            if (m.Msg == WM_PAINT && View == View.Details)
            {
                PlaceControls();
            }
            base.WndProc(ref m);
        }
    }
}
