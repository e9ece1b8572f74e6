/*
 * Holds one selectable monitor-file column. It has a fixed key and display name, plus mutable
 * selection, enablement and display position. A new column starts enabled and unselected.
 */
using System;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces;

namespace WmuxDALImpl.Classes.Helpers
{
    [Serializable]
    public class MonitorFileColumn : IGridColumn
    {
        public MonitorFileColumn(GlobalConsts.ColumnNames key, string name)
        {
            Key = key;
            ColumnName = name;
            IsEnabled = true;
            IsSelected = false;
        }
       
        public GlobalConsts.ColumnNames Key { get; private set; }

        public bool IsSelected { get; set; }

        public string ColumnName { get; private set; }

        public int DisplayIndex { get; set; }

        public bool IsEnabled { get; set; }
    }
}
