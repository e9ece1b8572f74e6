using System.Collections.ObjectModel;

namespace WmuxDALCommon
{
    /// <summary>
    /// An ObservableCollection that blocks duplicates when items are replaced through the indexer
    /// or inserted with TryInsertItem.
    /// </summary>
    public class ObservableHashSet<T> : ObservableCollection<T>
    {
        public ObservableHashSet()
        {
        }

        //override the SetItem implementation to allow for a set (indexer) call to take place.
        protected override void SetItem(int index, T item)
        {
            int existingItemIndex = this.IndexOf(item);
            // Replacing a slot with an item already at another index is silently ignored; writing
            // the same item into its own slot goes through.
            if (existingItemIndex >= 0 && existingItemIndex != index)
                return;
            else
                base.SetItem(index, item);
        }

        /// <summary>
        /// Returns false without inserting when an equal item is already present.
        /// </summary>
        public bool TryInsertItem(int index, T item)
        {
            if (this.Contains(item))
                return false;
            else
            {
                base.InsertItem(index, item);
                return true;
            }
        }

    }
}
