/*
 * A collection that can be observed and can take several items at once through AddRange.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALCommon.Holders
{
    public interface IRangeObservableCollection<T> : ICollection<T>, IObservable<T>
    {
        void AddRange(IEnumerable<T> list);
    }
}
