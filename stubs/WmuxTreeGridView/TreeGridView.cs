// Stand-in for the WmuxTreeGridView control library: a DataGridView whose rows are tree nodes
// (TreeGridNode). Root nodes are rows of the grid; a node's children are rows below it while the
// node is expanded. The first column (TreeGridColumn) indents by level and draws the node image and
// an expand/collapse glyph; TreeGridProgressColumn draws its cell value (0..100) as a bar.
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace WmuxTreeGridView
{
    public class TreeGridView : DataGridView
    {
        private readonly TreeGridNodeCollection _nodes;

        public TreeGridView()
        {
            _nodes = new TreeGridNodeCollection(this, null);
            RowTemplate = new TreeGridNode();
            ShowLines = true;
        }

        /// <summary>The root nodes.</summary>
        [Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
        public TreeGridNodeCollection Nodes
        {
            get { return _nodes; }
        }

        /// <summary>Images that nodes may pick by index (the screen leaves it empty).</summary>
        public ImageList ImageList { get; set; }

        /// <summary>Whether tree lines are drawn (only the glyph and the indent are drawn here).</summary>
        public bool ShowLines { get; set; }

        /// <summary>Clears the grid's rows along with the nodes.</summary>
        internal void ClearNodeRows()
        {
            Rows.Clear();
        }

        /// <summary>Puts a node (and, when it is expanded, its visible children) into the grid.</summary>
        internal void ShowNode(TreeGridNode node)
        {
            if (node.DataGridView != null)
                return;
            int index = RowIndexAfter(node);
            Rows.Insert(index, node);
            if (node.IsExpanded)
                foreach (TreeGridNode child in node.Nodes)
                    ShowNode(child);
        }

        /// <summary>Takes a node and its descendants out of the grid (the nodes keep their values).</summary>
        internal void HideNode(TreeGridNode node)
        {
            foreach (TreeGridNode child in node.Nodes)
                HideNode(child);
            if (node.DataGridView == this && node.Index >= 0)
                Rows.Remove(node);
        }

        /// <summary>The grid index where a node that is not shown yet goes: after its previous sibling's last shown row.</summary>
        private int RowIndexAfter(TreeGridNode node)
        {
            TreeGridNodeCollection siblings = node.Parent == null ? _nodes : node.Parent.Nodes;
            int position = siblings.IndexOf(node);
            for (int i = position - 1; i >= 0; i--)
            {
                TreeGridNode last = LastShown(siblings[i]);
                if (last != null)
                    return last.Index + 1;
            }
            if (node.Parent != null && node.Parent.DataGridView == this)
                return node.Parent.Index + 1;
            return node.Parent == null ? 0 : Rows.Count;
        }

        private static TreeGridNode LastShown(TreeGridNode node)
        {
            if (node.DataGridView == null)
                return null;
            if (node.IsExpanded)
                for (int i = node.Nodes.Count - 1; i >= 0; i--)
                {
                    TreeGridNode last = LastShown(node.Nodes[i]);
                    if (last != null)
                        return last;
                }
            return node;
        }

        protected override void OnCellMouseDown(DataGridViewCellMouseEventArgs e)
        {
            base.OnCellMouseDown(e);
            if (e.RowIndex < 0 || e.ColumnIndex < 0 || !(Columns[e.ColumnIndex] is TreeGridColumn))
                return;
            var node = Rows[e.RowIndex] as TreeGridNode;
            if (node == null || node.Nodes.Count == 0)
                return;
            // A click on the glyph (left of the indent) toggles the node.
            if (e.X < TreeGridCell.GlyphRight(node))
            {
                if (node.IsExpanded)
                    node.Collapse();
                else
                    node.Expand();
            }
        }
    }

    /// <summary>A row of the tree grid with child nodes.</summary>
    public class TreeGridNode : DataGridViewRow
    {
        private TreeGridNodeCollection _nodes;
        private bool _expanded;

        public TreeGridNode()
        {
        }

        internal TreeGridNode(TreeGridView grid, TreeGridNode parent)
        {
            Grid = grid;
            Parent = parent;
        }

        internal TreeGridView Grid { get; set; }

        public TreeGridNode Parent { get; internal set; }

        /// <summary>Depth: 1 for a root node.</summary>
        public int Level
        {
            get { return Parent == null ? 1 : Parent.Level + 1; }
        }

        public TreeGridNodeCollection Nodes
        {
            get { return _nodes ?? (_nodes = new TreeGridNodeCollection(Grid, this)); }
        }

        public bool IsExpanded
        {
            get { return _expanded; }
        }

        /// <summary>The picture drawn before the node's text in the tree column.</summary>
        public Image Image { get; set; }

        public bool Expand()
        {
            _expanded = true;
            if (DataGridView != null && Grid != null)
                foreach (TreeGridNode child in Nodes)
                    Grid.ShowNode(child);
            return true;
        }

        public bool Collapse()
        {
            _expanded = false;
            if (Grid != null)
                foreach (TreeGridNode child in Nodes)
                    Grid.HideNode(child);
            return true;
        }

        public override object Clone()
        {
            var clone = (TreeGridNode)base.Clone();
            clone.Grid = Grid;
            clone.Image = Image;
            return clone;
        }
    }

    /// <summary>The children of a node, or the root nodes of the grid.</summary>
    public class TreeGridNodeCollection : IEnumerable<TreeGridNode>
    {
        private readonly List<TreeGridNode> _list = new List<TreeGridNode>();
        private readonly TreeGridView _grid;
        private readonly TreeGridNode _owner;

        internal TreeGridNodeCollection(TreeGridView grid, TreeGridNode owner)
        {
            _grid = grid;
            _owner = owner;
        }

        public int Count
        {
            get { return _list.Count; }
        }

        public TreeGridNode this[int index]
        {
            get { return _list[index]; }
        }

        public int IndexOf(TreeGridNode node)
        {
            return _list.IndexOf(node);
        }

        /// <summary>Adds a node whose cells take the values in column order.</summary>
        public TreeGridNode Add(params object[] values)
        {
            var node = new TreeGridNode(_grid, _owner);
            node.CreateCells(_grid);
            for (int i = 0; i < values.Length && i < node.Cells.Count; i++)
                node.Cells[i].Value = values[i];
            return Add(node);
        }

        public TreeGridNode Add(TreeGridNode node)
        {
            node.Grid = _grid;
            node.Parent = _owner;
            _list.Add(node);
            // A root node is shown at once; a child when its parent is shown and expanded.
            if (_owner == null || (_owner.IsExpanded && _owner.DataGridView != null))
                _grid.ShowNode(node);
            return node;
        }

        public bool Remove(TreeGridNode node)
        {
            _grid.HideNode(node);
            return _list.Remove(node);
        }

        public void Clear()
        {
            foreach (TreeGridNode node in _list.ToArray())
                _grid.HideNode(node);
            _list.Clear();
            if (_owner == null)
                _grid.ClearNodeRows();
        }

        public IEnumerator<TreeGridNode> GetEnumerator()
        {
            return _list.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return _list.GetEnumerator();
        }
    }

    /// <summary>The tree column: indents by level, draws the glyph and the node image.</summary>
    public class TreeGridColumn : DataGridViewTextBoxColumn
    {
        public TreeGridColumn()
        {
            CellTemplate = new TreeGridCell();
        }

        /// <summary>Image for nodes that have none of their own.</summary>
        public Image DefaultNodeImage { get; set; }

        public override object Clone()
        {
            var clone = (TreeGridColumn)base.Clone();
            clone.DefaultNodeImage = DefaultNodeImage;
            return clone;
        }
    }

    public class TreeGridCell : DataGridViewTextBoxCell
    {
        internal const int Indent = 16;

        internal static int GlyphRight(TreeGridNode node)
        {
            return (node.Level - 1) * Indent + Indent;
        }

        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex,
            DataGridViewElementStates cellState, object value, object formattedValue, string errorText,
            DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            var node = OwningRow as TreeGridNode;
            Image image = node == null ? null : (node.Image ?? (OwningColumn as TreeGridColumn)?.DefaultNodeImage);
            int left = node == null ? 0 : GlyphRight(node);
            int imageWidth = image == null ? 0 : Math.Min(image.Width, cellBounds.Height) + 2;
            Padding old = cellStyle.Padding;
            cellStyle.Padding = new Padding(old.Left + left + imageWidth, old.Top, old.Right, old.Bottom);
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle, paintParts);
            cellStyle.Padding = old;
            if (node == null)
                return;
            if (node.Nodes.Count > 0)
            {
                int x = cellBounds.X + left - Indent + 4, y = cellBounds.Y + cellBounds.Height / 2 - 4;
                graphics.DrawRectangle(Pens.Gray, x, y, 8, 8);
                graphics.DrawLine(Pens.Black, x + 2, y + 4, x + 6, y + 4);
                if (!node.IsExpanded)
                    graphics.DrawLine(Pens.Black, x + 4, y + 2, x + 4, y + 6);
            }
            if (image != null)
            {
                int size = imageWidth - 2;
                graphics.DrawImage(image, cellBounds.X + left, cellBounds.Y + (cellBounds.Height - size) / 2, size, size);
            }
        }
    }

    /// <summary>Shows its value (0..100, as a number or a numeric string) as a progress bar.</summary>
    public class TreeGridProgressColumn : DataGridViewTextBoxColumn
    {
        public TreeGridProgressColumn()
        {
            CellTemplate = new TreeGridProgressCell();
        }
    }

    public class TreeGridProgressCell : DataGridViewTextBoxCell
    {
        protected override void Paint(Graphics graphics, Rectangle clipBounds, Rectangle cellBounds, int rowIndex,
            DataGridViewElementStates cellState, object value, object formattedValue, string errorText,
            DataGridViewCellStyle cellStyle, DataGridViewAdvancedBorderStyle advancedBorderStyle, DataGridViewPaintParts paintParts)
        {
            base.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, string.Empty, errorText, cellStyle, advancedBorderStyle,
                paintParts & ~DataGridViewPaintParts.ContentForeground);
            int percent;
            if (value == null || !int.TryParse(value.ToString(), out percent))
                return;
            percent = Math.Max(0, Math.Min(100, percent));
            var bar = new Rectangle(cellBounds.X + 2, cellBounds.Y + 3, cellBounds.Width - 5, cellBounds.Height - 7);
            graphics.DrawRectangle(Pens.Gray, bar);
            graphics.FillRectangle(Brushes.LimeGreen, bar.X + 1, bar.Y + 1, (bar.Width - 1) * percent / 100, bar.Height - 1);
            TextRenderer.DrawText(graphics, percent + "%", cellStyle.Font, bar, cellStyle.ForeColor,
                TextFormatFlags.HorizontalCenter | TextFormatFlags.VerticalCenter);
        }
    }
}
