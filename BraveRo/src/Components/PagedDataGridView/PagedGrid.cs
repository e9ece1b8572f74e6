// Written for the build (no file of the project held them): the paged virtual grid behind the trap
// viewer (ctlTrapsViewer): GridColumnMapper<T> (column number -> value of a row object),
// PageUpdateEventArgs<T>, PagedDataModel<T> (IPagedDataModel: a cache of fetched pages),
// PagedVirtualDataGridView<T> (IPagedVirtualGridView over a DataGridView in virtual mode) and
// PagedVirtualDataGridController<T>, which fetches the pages the grid asks for through the
// FetchPageDelegate that the owner gives.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace BraveRo.Components.PagedDataGridView
{
    /// <summary>Maps grid columns to values of the row objects.</summary>
    public class GridColumnMapper<T> where T : class
    {
        /// <summary>
        /// Binds a column number to a getter over T, so the non-generic IGridColumnMapping
        /// interface can hold typed getters.
        /// </summary>
        private class ColumnMapping : IGridColumnMapping
        {
            private readonly Func<T, object> m_getter;

            public ColumnMapping(int p_columnNumber, Func<T, object> p_getter)
            {
                ColumnNumber = p_columnNumber;
                m_getter = p_getter;
            }

            public int ColumnNumber { get; private set; }

            public object GetValue(object dataObject)
            {
                // A null object or one of another type yields null here, so the getter is only
                // ever called with a non-null T.
                T item = dataObject as T;
                return item == null ? null : m_getter(item);
            }
        }

        /// <summary>
        /// Keyed by column number: at most one mapping per column.
        /// </summary>
        private readonly Dictionary<int, IGridColumnMapping> m_mappings = new Dictionary<int, IGridColumnMapping>();

        public void AddMapping(int p_columnNumber, Func<T, object> p_getter)
        {
            // Mapping a column number a second time replaces the earlier getter rather than adding
            // a second one.
            m_mappings[p_columnNumber] = new ColumnMapping(p_columnNumber, p_getter);
        }

        /// <summary>The value of the column for the object; null for an unmapped column or no object.</summary>
        public object GetValue(int p_columnNumber, T p_item)
        {
            IGridColumnMapping mapping;
            return m_mappings.TryGetValue(p_columnNumber, out mapping) ? mapping.GetValue(p_item) : null;
        }
    }

    public class PageUpdateEventArgs<T> : EventArgs
    {
        public PageUpdateEventArgs(IList<T> p_page, int p_pageNumber)
        {
            Page = p_page;
            PageNumber = p_pageNumber;
        }

        public IList<T> Page { get; private set; }
        public int PageNumber { get; private set; }
    }

    /// <summary>The pages fetched so far. Asking for a row of a page not yet fetched raises
    /// PageFetchAsync (RequestedPage names it); the owner answers with SetPage.</summary>
    public class PagedDataModel<T> : IPagedDataModel<T>
    {
        /// <summary>
        /// Page number to page contents; a page is present only after SetPage has stored a non-null
        /// list for it.
        /// </summary>
        private readonly Dictionary<int, IList<T>> m_pages = new Dictionary<int, IList<T>>();

        public PagedDataModel(int p_pageSize)
        {
            // A page size of zero would make the division and remainder in GetObjectForRow throw,
            // so it is rejected here.
            if (p_pageSize <= 0) throw new ArgumentOutOfRangeException("p_pageSize");
            PageSize = p_pageSize;
            // -1 means no fetch has been requested yet.
            RequestedPage = -1;
        }

        /// <summary>
        /// Rows beyond ItemCount are never looked up, even when a fetched page holds more items.
        /// </summary>
        public int ItemCount { get; set; }
        public int PageSize { get; private set; }
        /// <summary>The page that the last PageFetchAsync asked for.</summary>
        public int RequestedPage { get; private set; }

        public event EventHandler<PageUpdateEventArgs<T>> PageFetchCompleted;
        public event EventHandler PageFetchAsync;

        /// <summary>
        /// Null means the page has not been fetched, or was dropped by Reset or by a null SetPage.
        /// </summary>
        public IEnumerable<T> this[int pageNumber]
        {
            get
            {
                IList<T> page;
                return m_pages.TryGetValue(pageNumber, out page) ? page : null;
            }
        }

        public void SetPage(IList<T> page, int pageNumber)
        {
            // A null page removes any cached copy, so the next row lookup on that page raises
            // PageFetchAsync again.
            if (page == null)
            {
                m_pages.Remove(pageNumber);
            }
            else
            {
                m_pages[pageNumber] = page;
            }
            // PageFetchCompleted fires for null pages too, so handlers must allow a null Page.
            EventHandler<PageUpdateEventArgs<T>> handler = PageFetchCompleted;
            if (handler != null) handler(this, new PageUpdateEventArgs<T>(page, pageNumber));
        }

        /// <summary>
        /// Only the cache is cleared; ItemCount and RequestedPage keep their values, and callers
        /// such as RefreshGrid set the count themselves.
        /// </summary>
        public void Reset()
        {
            m_pages.Clear();
        }

        public T GetObjectForRow(int rowIndex)
        {
            if (rowIndex < 0 || rowIndex >= ItemCount) return default(T);
            // Example: with PageSize 50, row 123 is on page 123 / 50 = 2 at index 123 % 50 = 23.
            int pageNumber = rowIndex / PageSize;
            IList<T> page;
            if (!m_pages.TryGetValue(pageNumber, out page))
            {
                // RequestedPage is set before the event is raised because the event carries no
                // arguments; the handler reads the page number from here.
                RequestedPage = pageNumber;
                EventHandler handler = PageFetchAsync;
                // The handler runs synchronously on this call; the controller's handler fetches
                // and stores the page before returning, so the lookup below can find it.
                if (handler != null) handler(this, EventArgs.Empty);
                // A handler that stores nothing, or stores null, leaves the row empty.
                if (!m_pages.TryGetValue(pageNumber, out page)) return default(T);
            }
            int index = rowIndex % PageSize;
            // A short last page leaves later rows empty instead of throwing.
            return index < page.Count ? page[index] : default(T);
        }
    }

    /// <summary>A DataGridView in virtual mode that shows the rows of a paged model.</summary>
    public class PagedVirtualDataGridView<T> : IPagedVirtualGridView<T> where T : class
    {
        private readonly DataGridView m_grid;

        public PagedVirtualDataGridView(DataGridView p_grid, GridColumnMapper<T> p_columnMapper)
        {
            if (p_grid == null) throw new ArgumentNullException("p_grid");
            m_grid = p_grid;
            ColumnMapper = p_columnMapper;
            // Virtual mode makes the grid store no cell values and ask for each one through
            // CellValueNeeded.
            m_grid.VirtualMode = true;
            m_grid.CellValueNeeded += Grid_CellValueNeeded;
            m_grid.RowsAdded += Grid_RowsAdded;
        }

        public event DataGridViewCellValueEventHandler CellValueNeeded;
        public event DataGridViewRowsAddedEventHandler RowsAddedEvent;

        public GridColumnMapper<T> ColumnMapper { get; private set; }
        public IPagedDataModel<T> Model { get; set; }

        public IList<T> SelectedItems
        {
            get
            {
                List<T> items = new List<T>();
                if (Model == null) return items;
                // Only rows whose page is cached or can be fetched contribute; rows that resolve
                // to null are skipped.
                foreach (DataGridViewRow row in m_grid.SelectedRows)
                {
                    T item = Model.GetObjectForRow(row.Index);
                    if (item != null) items.Add(item);
                }
                return items;
            }
        }

        public int RowCount
        {
            get { return m_grid.RowCount; }
            set
            {
                // Zero or a negative count clears the rows instead of being assigned to RowCount.
                if (value <= 0)
                {
                    m_grid.Rows.Clear();
                }
                else
                {
                    m_grid.RowCount = value;
                }
                // Forces a repaint so visible cells ask for their values again.
                m_grid.Invalidate();
            }
        }

        /// <summary>
        /// Drops the cached pages and the count as well as the rows, so nothing is served from
        /// stale pages afterwards.
        /// </summary>
        public void Clear()
        {
            if (Model != null)
            {
                Model.Reset();
                Model.ItemCount = 0;
            }
            RowCount = 0;
        }

        public void SetForeColor(int rowIndex, Color color)
        {
            // Out-of-range indexes are ignored.
            if (rowIndex >= 0 && rowIndex < m_grid.RowCount)
            {
                m_grid.Rows[rowIndex].DefaultCellStyle.ForeColor = color;
            }
        }

        /// <summary>
        /// Detaches from the grid so it stops calling into this object; the grid itself is left to
        /// its owner.
        /// </summary>
        public void Dispose()
        {
            m_grid.CellValueNeeded -= Grid_CellValueNeeded;
            m_grid.RowsAdded -= Grid_RowsAdded;
        }

        /// <summary>
        /// Each cell the grid paints arrives here; the row's object is looked up through the model,
        /// which can trigger a page fetch.
        /// </summary>
        private void Grid_CellValueNeeded(object sender, DataGridViewCellValueEventArgs e)
        {
            if (Model != null && ColumnMapper != null)
            {
                T item = Model.GetObjectForRow(e.RowIndex);
                if (item != null)
                {
                    e.Value = ColumnMapper.GetValue(e.ColumnIndex, item);
                    IForeColorable colorable = item as IForeColorable;
                    // The row colour is written only when it differs from the item's colour, so
                    // repeated cell requests for the same row do not rewrite the style.
                    if (colorable != null && m_grid.Rows[e.RowIndex].DefaultCellStyle.ForeColor != colorable.ForeColor)
                    {
                        SetForeColor(e.RowIndex, colorable.ForeColor);
                    }
                }
            }
            // Outside listeners are called after the value has been set, even when no model or
            // mapper is present.
            DataGridViewCellValueEventHandler handler = CellValueNeeded;
            if (handler != null) handler(sender, e);
        }

        private void Grid_RowsAdded(object sender, DataGridViewRowsAddedEventArgs e)
        {
            DataGridViewRowsAddedEventHandler handler = RowsAddedEvent;
            if (handler != null) handler(sender, e);
        }
    }

    /// <summary>Joins a paged grid view to its model and fetches pages on demand.</summary>
    public class PagedVirtualDataGridController<T> : IDisposable where T : class
    {
        private readonly IPagedVirtualGridView<T> m_view;
        private readonly PagedDataModel<T> m_model;
        private readonly FetchPageDelegate<T> m_fetchPage;

        /// <summary>
        /// Both the view and the fetch delegate are required; a page size of zero or less is
        /// rejected by the model.
        /// </summary>
        public PagedVirtualDataGridController(IPagedVirtualGridView<T> p_view, int p_pageSize, FetchPageDelegate<T> p_fetchPage)
        {
            if (p_view == null) throw new ArgumentNullException("p_view");
            if (p_fetchPage == null) throw new ArgumentNullException("p_fetchPage");
            m_view = p_view;
            m_fetchPage = p_fetchPage;
            m_model = new PagedDataModel<T>(p_pageSize);
            m_model.PageFetchAsync += Model_PageFetchAsync;
            // Giving the view this model is what routes the grid's cell requests through the page
            // cache and into Model_PageFetchAsync.
            m_view.Model = m_model;
        }

        /// <summary>Drops the fetched pages and shows count rows, fetched again as the grid asks.</summary>
        public void RefreshGrid(int p_count)
        {
            // The cache is reset before the count changes, so the rows repainted after the change
            // are fetched again.
            m_model.Reset();
            // A negative count becomes 0, which the view's RowCount setter turns into clearing the
            // rows.
            m_model.ItemCount = Math.Max(0, p_count);
            m_view.RowCount = m_model.ItemCount;
        }

        public void Dispose()
        {
            // Unsubscribing first means the Reset and view disposal below cannot set off a fetch.
            m_model.PageFetchAsync -= Model_PageFetchAsync;
            m_model.Reset();
            m_view.Dispose();
        }

        /// <summary>
        /// Runs inside GetObjectForRow: fetches the requested page through the owner's delegate and
        /// stores it at once, so the waiting lookup finds it.
        /// </summary>
        private void Model_PageFetchAsync(object sender, EventArgs e)
        {
            int pageNumber = m_model.RequestedPage;
            // The delegate receives the page number and the page size; a null result makes SetPage
            // drop that page instead of caching it.
            IList<T> page = m_fetchPage(pageNumber, m_model.PageSize);
            m_model.SetPage(page, pageNumber);
        }
    }
}
