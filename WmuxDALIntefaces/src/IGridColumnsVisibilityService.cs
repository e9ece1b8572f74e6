/*
 * Pairs each column-selection method with an event whose handler takes the same arguments: opening
 * passes a callback that receives the chosen columns, and closing passes the selected columns. The
 * bool tells whether the call came from the grid.
 */
using System;
using System.Collections.Generic;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALIntefaces
{
    public interface IGridColumnsVisibilityService : ISingletoneService, IDisposable
    {
        void ColumnsSelectionScreenOpened(Action<List<IGridColumn>> callbackAction, bool fromGrid);
        event Action<Action<List<IGridColumn>>, bool> OnColumnsSelectionScreenOpened;
        void ColumnsSelectionScreenClosed(List<IGridColumn> selectedColumns, bool fromGrid);
        event Action<List<IGridColumn>, bool> OnColumnsSelectionScreenClosed;
    }
}
