/*
 * Adds a bulk AddRange to an ObservableCollection that raises a single Reset change notification
 * for the whole batch instead of one notification per item. AddRange sets a private flag that
 * makes the OnCollectionChanged override drop events, adds the items, then clears the flag and
 * sends the Reset.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.Linq;

namespace WmuxDALCommon
{
    public class AddRangeObservableCollection<T> : ObservableCollection<T>
    {
        public void AddRange(IEnumerable<T> items)
        {
            if (items == null)
            {
                // A null sequence throws here; an empty one passes this check, and Any then skips
                // the whole block, so no Reset is raised.
                throw new ArgumentNullException("items");
            }

            if (items.Any())
            {
                try
                {
                    // While this flag is set, each Add still changes the list, but its own
                    // CollectionChanged event is dropped by the override below.
                    this.suppressOnCollectionChanged = true;

                    foreach (var item in items)
                    {
                        this.Add(item);
                    }
                }
                finally
                {
                    // The flag is cleared in finally before the Reset is raised; otherwise the
                    // Reset itself would be dropped. This also holds when enumerating or adding
                    // throws partway, so listeners re-read whatever items did get added.
                    this.suppressOnCollectionChanged = false;
                    this.OnCollectionChanged(new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
                }
            }
        }

        protected override void OnCollectionChanged(NotifyCollectionChangedEventArgs e)
        {
            if (!this.suppressOnCollectionChanged)
            {
                base.OnCollectionChanged(e);
            }
        }

        private bool suppressOnCollectionChanged;
    }
}
