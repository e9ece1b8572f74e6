namespace BraveRo.Components.PagedDataGridView
{
    /// <summary>
    /// Grid column mapping interface.
    /// </summary>
    public interface IGridColumnMapping
    {
        /// <summary>
        /// Gets the col num.
        /// </summary>
        int ColumnNumber { get; }
        /// <summary>
        /// Gets the value.
        /// </summary>
        /// <param name="dataObject">The data object.</param>
        /// <returns></returns>
        object GetValue(object dataObject);
    }
}
