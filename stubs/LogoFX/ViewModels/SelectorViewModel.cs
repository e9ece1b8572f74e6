// Stands in for LogoFX.ViewModels: ObjectsListViewModel, SelectorViewModel<T, TChild>, IViewModelsCollection<T>,
// ChildEventArgs<T>, ChildOperation and SelectionMode (LogoFX library, not served).
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq;
using System.Windows.Threading;

namespace LogoFX.ViewModels
{
    public enum ChildOperation
    {
        Add,
        Remove
    }

    /// <summary>Says which child view model was added to or removed from a list.</summary>
    public class ChildEventArgs<T> : EventArgs
    {
        public ChildEventArgs(ChildOperation action, T item, int index)
        {
            Action = action;
            Item = item;
            Index = index;
        }

        public ChildOperation Action { get; private set; }
        public T Item { get; private set; }
        public int Index { get; private set; }
    }

    /// <summary>How many children a selector lets be selected at once.</summary>
    [Flags]
    public enum SelectionMode
    {
        Single = 1,
        Multiple = 2
    }

    /// <summary>An observable list of child view models.</summary>
    public interface IViewModelsCollection<T> : IList<T>, INotifyCollectionChanged, INotifyPropertyChanged
    {
    }

    public class ViewModelsCollection<T> : ObservableCollection<T>, IViewModelsCollection<T>
    {
    }

    /// <summary>
    /// A view model over a list of models: Children holds one view model a model and follows the
    /// list when it is an INotifyCollectionChanged. The children are built on first access (Children
    /// or a ChildrenChanged subscriber), so a subscriber added right after construction sees them added.
    /// </summary>
    public class ObjectsListViewModel : ObjectViewModel
    {
        private readonly ViewModelsCollection<IObjectViewModel> _children = new ViewModelsCollection<IObjectViewModel>();
        private readonly IEnumerable _models;
        private readonly Func<object, IObjectViewModel> _creator;
        private EventHandler<ChildEventArgs<IObjectViewModel>> _childrenChanged;
        private bool _built;

        public ObjectsListViewModel(object model, IEnumerable models, Func<object, IObjectViewModel> creator)
            : base(model)
        {
            _models = models;
            _creator = creator;
        }

        private void BuildChildren()
        {
            if (_built || _models == null)
                return;
            _built = true;
            foreach (var item in _models)
                AddChild(item, _children.Count);
            if (_models is INotifyCollectionChanged observable)
                observable.CollectionChanged += ModelsCollectionChanged;
        }

        public IViewModelsCollection<IObjectViewModel> Children
        {
            get { BuildChildren(); return _children; }
        }

        public event EventHandler<ChildEventArgs<IObjectViewModel>> ChildrenChanged
        {
            add { _childrenChanged += value; BuildChildren(); }
            remove { _childrenChanged -= value; }
        }

        protected virtual void OnChildrenChanged(ChildEventArgs<IObjectViewModel> args)
        {
            _childrenChanged?.Invoke(this, args);
        }

        private void ModelsCollectionChanged(object sender, NotifyCollectionChangedEventArgs e)
        {
            // The list may change on a worker thread; the children (bound to the view) change on the UI thread.
            Dispatch.OnUiThread(() => ApplyChange(e));
        }

        private void ApplyChange(NotifyCollectionChangedEventArgs e)
        {
            switch (e.Action)
            {
                case NotifyCollectionChangedAction.Add:
                    int index = e.NewStartingIndex >= 0 ? e.NewStartingIndex : _children.Count;
                    foreach (var item in e.NewItems)
                        AddChild(item, Math.Min(index++, _children.Count));
                    break;
                case NotifyCollectionChangedAction.Remove:
                    foreach (var item in e.OldItems)
                        RemoveChild(item);
                    break;
                case NotifyCollectionChangedAction.Replace:
                    foreach (var item in e.OldItems)
                        RemoveChild(item);
                    foreach (var item in e.NewItems)
                        AddChild(item, _children.Count);
                    break;
                default:
                    // Reset or Move: build the children again from the list.
                    foreach (var child in _children.ToList())
                        RemoveChild(child.Model);
                    foreach (var item in _models.Cast<object>().ToList())
                        AddChild(item, _children.Count);
                    break;
            }
        }

        private void AddChild(object model, int index)
        {
            var child = _creator(model);
            if (child == null)
                return;
            _children.Insert(index, child);
            OnChildAdded(child);
            OnChildrenChanged(new ChildEventArgs<IObjectViewModel>(ChildOperation.Add, child, index));
        }

        private void RemoveChild(object model)
        {
            int index = -1;
            for (int i = 0; i < _children.Count; i++)
            {
                if (Equals(_children[i].Model, model))
                {
                    index = i;
                    break;
                }
            }
            if (index < 0)
                return;
            var child = _children[index];
            _children.RemoveAt(index);
            OnChildRemoved(child);
            OnChildrenChanged(new ChildEventArgs<IObjectViewModel>(ChildOperation.Remove, child, index));
            (child as IDisposable)?.Dispose();
        }

        internal virtual void OnChildAdded(IObjectViewModel child) { }

        internal virtual void OnChildRemoved(IObjectViewModel child) { }

        public override void Dispose()
        {
            if (_models is INotifyCollectionChanged observable)
                observable.CollectionChanged -= ModelsCollectionChanged;
            base.Dispose();
        }
    }

    /// <summary>
    /// A list of child view models over models of type TChild, with their selection: SelectedItems
    /// follows the children's IsSelected, and SelectedItem is the last one selected.
    /// </summary>
    public class SelectorViewModel<T, TChild> : ObjectsListViewModel, IObjectViewModel<T>
    {
        private readonly ObservableCollection<IObjectViewModel<TChild>> _selectedItems = new ObservableCollection<IObjectViewModel<TChild>>();
        private readonly SelectionMode _selectionMode;
        private IObjectViewModel<TChild> _selectedItem;
        private bool _updatingSelection;

        public SelectorViewModel(T model, IEnumerable models, Func<TChild, IObjectViewModel<TChild>> creator)
            : this(model, models, creator, SelectionMode.Multiple)
        {
        }

        public SelectorViewModel(T model, IEnumerable models, Func<TChild, IObjectViewModel<TChild>> creator, SelectionMode selectionMode)
            : base(model, models, m => creator((TChild)m))
        {
            _selectionMode = selectionMode;
        }

        public new T Model
        {
            get { return (T)base.Model; }
        }

        public SelectionMode SelectionMode
        {
            get { return _selectionMode; }
        }

        public ObservableCollection<IObjectViewModel<TChild>> SelectedItems
        {
            get { return _selectedItems; }
        }

        public IObjectViewModel<TChild> SelectedItem
        {
            get { return _selectedItem; }
            set
            {
                if (ReferenceEquals(_selectedItem, value))
                    return;
                if (value == null)
                {
                    foreach (var item in _selectedItems.ToList())
                        item.IsSelected = false;
                }
                else
                {
                    value.IsSelected = true;
                }
                SetSelectedItem(value);
            }
        }

        /// <summary>Unselects every selected child (016: before the list's filter changes).</summary>
        public void ClearSelection()
        {
            SelectedItem = null;
        }

        private void SetSelectedItem(IObjectViewModel<TChild> value)
        {
            if (ReferenceEquals(_selectedItem, value))
                return;
            _selectedItem = value;
            NotifyOfPropertyChange(nameof(SelectedItem));
        }

        internal override void OnChildAdded(IObjectViewModel child)
        {
            child.PropertyChanged += ChildPropertyChanged;
            if (child.IsSelected)
                Select((IObjectViewModel<TChild>)child);
        }

        internal override void OnChildRemoved(IObjectViewModel child)
        {
            child.PropertyChanged -= ChildPropertyChanged;
            Unselect((IObjectViewModel<TChild>)child);
        }

        private void ChildPropertyChanged(object sender, PropertyChangedEventArgs e)
        {
            if (!string.IsNullOrEmpty(e.PropertyName) && e.PropertyName != "IsSelected")
                return;
            var child = (IObjectViewModel<TChild>)sender;
            if (child.IsSelected)
                Select(child);
            else
                Unselect(child);
        }

        private void Select(IObjectViewModel<TChild> child)
        {
            if (_updatingSelection)
                return;
            _updatingSelection = true;
            try
            {
                if ((_selectionMode & SelectionMode.Multiple) == 0)
                {
                    foreach (var other in _selectedItems.Where(i => !ReferenceEquals(i, child)).ToList())
                    {
                        other.IsSelected = false;
                        _selectedItems.Remove(other);
                    }
                }
                if (!_selectedItems.Contains(child))
                    _selectedItems.Add(child);
                SetSelectedItem(child);
            }
            finally
            {
                _updatingSelection = false;
            }
        }

        private void Unselect(IObjectViewModel<TChild> child)
        {
            if (_updatingSelection)
                return;
            if (_selectedItems.Remove(child) && ReferenceEquals(_selectedItem, child))
                SetSelectedItem(_selectedItems.LastOrDefault());
        }
    }
}
