using System.Collections.Generic;
using System.Windows.Forms;
using System.Drawing;
using System.Xml.Serialization;
using System.Reflection.Emit;
using System.Collections;

namespace BraveRo.Components.PagedDataGridView
{
    /// <summary>
    /// PagedDataGridView interface.
    /// </summary>
    /// <typeparam name="TBoundType">Bound datatype.</typeparam>
    public interface IPagedVirtualGridView<TBoundType>
        where TBoundType : class
    {
        /// <summary>
        /// Occurs when [cell value needed].
        /// </summary>
        event DataGridViewCellValueEventHandler CellValueNeeded;
        /// <summary>
        /// Occurs when [rows added event].
        /// </summary>
        event DataGridViewRowsAddedEventHandler RowsAddedEvent;

        /// <summary>
        /// Gets the column mapper.
        /// </summary>
        GridColumnMapper<TBoundType> ColumnMapper { get;  }
        /// <summary>
        /// Gets or sets the model.
        /// </summary>
        IPagedDataModel<TBoundType> Model { get; set; }
        /// <summary>
        /// Gets the selected items.
        /// </summary>
        IList<TBoundType> SelectedItems { get; }
        /// <summary>
        /// Gets or sets the row count.
        /// </summary>
        int RowCount { get; set; }
        /// <summary>
        /// Clear list.
        /// </summary>
        void Clear();
        /// <summary>
        /// Set color for alarms(traps)
        /// </summary>
        /// <param name="rowIndex">The row index</param>
        /// <param name="color">The color</param>
        void SetForeColor(int rowIndex, Color color);

        /// <summary>
        /// Clear all.
        /// </summary>
        void Dispose();
    }
}
