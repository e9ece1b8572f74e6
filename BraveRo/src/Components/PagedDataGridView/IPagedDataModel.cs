using System;
using System.Collections.Generic;

namespace BraveRo.Components.PagedDataGridView
{
    /// <summary>
    /// Paged data model interface.
    /// </summary>
    public interface IPagedDataModel<TPagedType>
    {
        /// <summary>
        /// Gets or sets the item count.
        /// </summary>
        int ItemCount { get; set; }
        /// <summary>
        /// Gets the size of the page.
        /// </summary>
        int PageSize { get; }
        /// <summary>
        /// Gets the <see cref="IEnumerable&lt;TPagedType&gt;"/> at the specified page number.
        /// </summary>
        /// <value></value>
        IEnumerable<TPagedType> this[int pageNumber] { get; }
        /// <summary>
        /// Sets the page.
        /// </summary>
        /// <param name="page">The page.</param>
        /// <param name="pageNumber">The page number.</param>
        void SetPage(IList<TPagedType> page, int pageNumber);
        /// <summary>
        /// Resets the source
        /// </summary>
        void Reset();
        /// <summary>
        /// Gets the object for row.
        /// </summary>
        /// <param name="rowIndex">Index of the row.</param>
        /// <returns></returns>
        TPagedType GetObjectForRow(int rowIndex);
        /// <summary>
        /// Occurs when [page fetch completed].
        /// </summary>
        event EventHandler<PageUpdateEventArgs<TPagedType>> PageFetchCompleted;
        /// <summary>
        /// Occurs when [page fetch async].
        /// </summary>
        event EventHandler PageFetchAsync;
    }
}
