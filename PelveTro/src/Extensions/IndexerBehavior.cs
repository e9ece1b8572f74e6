/*
 * Numbers a DataGrid's rows by writing each item's 1-based position into items that implement
 * IHaveIndex, and redoes this whenever a row loads or unloads.
 */
using System.Windows;
using System.Windows.Controls;
using System.Windows.Interactivity;
using LogoFX.Interfaces;

namespace PelveTro.Extensions
{
    using System;
    using System.Windows.Controls;
    using System.Windows.Interactivity;
    using System.Linq;

    public class IndexerBehavior : Behavior<DataGrid>
    {
        private int _count;

        protected override void OnAttached()
        {
            AssociatedObject.UnloadingRow += DataGridRowsUpdated;
            AssociatedObject.LoadingRow += DataGridRowsUpdated;
            base.OnAttached();
        }

        protected override void OnDetaching()
        {
            AssociatedObject.UnloadingRow -= DataGridRowsUpdated;
            AssociatedObject.LoadingRow -= DataGridRowsUpdated;
            base.OnDetaching();
        }

        private void DataGridRowsUpdated(object sender, DataGridRowEventArgs e)
        {
            DataGrid dataGrid = AssociatedObject;
            // Skips the pass when the item count has not changed since the last pass and no
            // indexed item still has Index 0, so a newly added item forces renumbering even if the
            // count is the same.
            if(dataGrid == null ||  dataGrid.Items.Count == 0 ||  (_count == dataGrid.Items.Count && !IsAnyZeroValue(dataGrid.Items))) return;
            for (int i = 0; i < dataGrid.Items.Count; i++)
            {
                // Items without IHaveIndex are skipped but still take up a position; the third
                // item gets 3 either way.
                if (dataGrid.Items[i] is IHaveIndex)
                    (dataGrid.Items[i] as IHaveIndex).Index = i + 1;
            }
            _count = dataGrid.Items.Count;
        }

        private bool IsAnyZeroValue(ItemCollection items)
        {
            return items.Cast<object>().Any(item => item is IHaveIndex && (item as IHaveIndex).Index == 0);
        }
    }
}
