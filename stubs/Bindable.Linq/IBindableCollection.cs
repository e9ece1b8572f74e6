// Stands in for Bindable LINQ's IBindableCollection<T>: the result of a bindable query, which
// raises CollectionChanged when its sources change.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;

namespace Bindable.Linq.Interfaces
{
    public interface IBindableCollection<out T> : IEnumerable<T>, INotifyCollectionChanged, INotifyPropertyChanged, IDisposable
    {
        int Count { get; }
        T this[int index] { get; }
        void Refresh();
    }
}
