// Missing pieces of the project, written from their caller (019 CPMModelBase, the performance
// monitoring list): a list view sorted by the column the user clicks, each column with its own
// comparer (text, number, date), and the number and date comparers beside ListViewTextSort.
using System;
using System.Globalization;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    /// <summary>Orders rows by the integer value of a column; text that is no number sorts as text after numbers.</summary>
    public class ListViewInt32Sort : ListViewTextSort
    {
        public ListViewInt32Sort(int sortColumn, bool ascending) : base(sortColumn, ascending) { }

        protected override int OnCompare(string lhs, string rhs)
        {
            int left, right;
            bool leftOk = int.TryParse(lhs, NumberStyles.Integer, CultureInfo.InvariantCulture, out left);
            bool rightOk = int.TryParse(rhs, NumberStyles.Integer, CultureInfo.InvariantCulture, out right);
            if (leftOk && rightOk) return left.CompareTo(right);
            if (leftOk) return -1;
            if (rightOk) return 1;
            return base.OnCompare(lhs, rhs);
        }
    }

    /// <summary>Orders rows by the date and time of a column; text that is no date sorts as text after dates.</summary>
    public class ListViewDateSort : ListViewTextSort
    {
        public ListViewDateSort(int sortColumn, bool ascending) : base(sortColumn, ascending) { }

        protected override int OnCompare(string lhs, string rhs)
        {
            DateTime left, right;
            bool leftOk = DateTime.TryParse(lhs, out left);
            bool rightOk = DateTime.TryParse(rhs, out right);
            if (leftOk && rightOk) return left.CompareTo(right);
            if (leftOk) return -1;
            if (rightOk) return 1;
            return base.OnCompare(lhs, rhs);
        }
    }

    /// <summary>
    /// Sorts a list view by one column with the comparer type given for that column (a
    /// ListViewTextSort kind taking (column, ascending)); a click on a column header sorts by it,
    /// and a second click on the same column turns the order round.
    /// </summary>
    public class ListViewSortManager
    {
        private readonly ListView m_listView;
        private readonly Type[] m_comparers;
        private int m_column;
        private SortOrder m_order;

        public ListViewSortManager(ListView listView, Type[] comparers, int column, SortOrder order)
        {
            m_listView = listView;
            m_comparers = comparers;
            m_column = column;
            m_order = order;
            m_listView.ColumnClick += OnColumnClick;
        }

        public int Column { get { return m_column; } }

        public SortOrder SortOrder { get { return m_order; } }

        public void Sort(int column, SortOrder order)
        {
            m_column = column;
            m_order = order;
            if (order == SortOrder.None || column < 0 || column >= m_comparers.Length || m_comparers[column] == null)
            {
                m_listView.ListViewItemSorter = null;
                return;
            }
            m_listView.ListViewItemSorter = (System.Collections.IComparer)Activator.CreateInstance(m_comparers[column], column, order == SortOrder.Ascending);
            m_listView.Sort();
        }

        private void OnColumnClick(object sender, ColumnClickEventArgs e)
        {
            SortOrder order = (e.Column == m_column && m_order == SortOrder.Ascending) ? SortOrder.Descending : SortOrder.Ascending;
            Sort(e.Column, order);
        }
    }
}
