// Stands in for Bindable LINQ's query results: a read-only list computed from its sources that is
// computed again, with a Reset, whenever a source collection raises CollectionChanged. Changes of a
// property of an item inside a source are not followed.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using Bindable.Linq.Interfaces;

namespace Bindable.Linq
{
    /// <summary>
    /// Results are cached in _items on first read and dropped by Refresh, so each source change
    /// costs one Reset event and a full recomputation on the next read; Dispose only unsubscribes
    /// from the sources.
    /// </summary>
    internal sealed class BindableQuery<T> : IBindableCollection<T>
    {
        private readonly Func<IEnumerable<T>> _evaluate;
        private readonly INotifyCollectionChanged[] _sources;
        private List<T> _items;

        public BindableQuery(Func<IEnumerable<T>> evaluate, params object[] sources)
        {
            _evaluate = evaluate;
            _sources = sources.OfType<INotifyCollectionChanged>().ToArray();
            foreach (var source in _sources)
                source.CollectionChanged += OnSourceChanged;
        }

        public event NotifyCollectionChangedEventHandler CollectionChanged;
        public event PropertyChangedEventHandler PropertyChanged;

        private List<T> Items
        {
            get { return _items ?? (_items = _evaluate().ToList()); }
        }

        public int Count
        {
            get { return Items.Count; }
        }

        public T this[int index]
        {
            get { return Items[index]; }
        }

        public void Refresh()
        {
            _items = null;
            var collectionChanged = CollectionChanged;
            if (collectionChanged != null)
                collectionChanged(this, new NotifyCollectionChangedEventArgs(NotifyCollectionChangedAction.Reset));
            var propertyChanged = PropertyChanged;
            if (propertyChanged != null)
            {
                propertyChanged(this, new PropertyChangedEventArgs("Count"));
                propertyChanged(this, new PropertyChangedEventArgs("Item[]"));
            }
        }

        private void OnSourceChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            Refresh();
        }

        public IEnumerator<T> GetEnumerator()
        {
            return Items.GetEnumerator();
        }

        IEnumerator IEnumerable.GetEnumerator()
        {
            return GetEnumerator();
        }

        public void Dispose()
        {
            foreach (var source in _sources)
                source.CollectionChanged -= OnSourceChanged;
        }
    }
}
