/*
 * Compares ListView items by the text of one sub-item column, for use as a ListView sorter;
 * subclasses override OnCompare to change how two non-empty texts are ordered.
 */
using System.Collections;
using System.Windows.Forms;

namespace WmuxCommonCS
{
    public class ListViewTextSort : IComparer
    {
        private int m_column;
        private bool m_ascending;

        public ListViewTextSort(int sortColumn, bool ascending)
        {
            m_column = sortColumn;
            m_ascending = ascending;
        }

        public int Compare(object lhs, object rhs)
        {
            var itemLhs = lhs as ListViewItem;
            var itemRhs = rhs as ListViewItem;
            // Anything that is not a ListViewItem compares as equal.
            if (itemLhs == null || itemRhs == null)
            {
                return 0;
            }

            ListViewItem.ListViewSubItemCollection cLhs = (itemLhs).SubItems;
            ListViewItem.ListViewSubItemCollection cRhs = (itemRhs).SubItems;

            // A missing sub-item counts as empty text; for example, column 2 on an item with two
            // sub-items yields an empty string.
            string strLhs = cLhs.Count > m_column ? cLhs[m_column].Text : string.Empty;
            string strRhs = cRhs.Count > m_column ? cRhs[m_column].Text : string.Empty;
            
            int result = 0;
            // Empty text bypasses OnCompare and sorts before any non-empty text when ascending.
            if (strLhs.Length == 0 || strRhs.Length == 0)
            {
                result = strLhs.CompareTo(strRhs);
            }
            else
            {
                result = OnCompare(strLhs, strRhs);
            }

            if (!m_ascending)
            {
                result = -result;
            }

            return result;
        }

        protected virtual int OnCompare(string lhs, string rhs)
        {
            return string.Compare(lhs, rhs, false);
        }
    }
}
