/*
 * Stores the selected grid columns and hands them back through a callback rather than a return
 * value.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces.Interfaces
{
    public interface IMonitorFileHelper
    {
        void UpdateSelectedHeaders(List<IGridColumn> gridColumns);

        void SelectedHeadersRequest(System.Action<List<IGridColumn>> action);
    }
}
