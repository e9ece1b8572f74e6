// Stands in for Caliburn.Micro's synchronous conductors: Conductor<T> (one active item) and
// Conductor<T>.Collection.OneActive (a list of items, one of them active), with ActivateItem,
// DeactivateItem(item, close), CloseItem, ActiveItem, Items and the CanClose(Action<bool>) guard.
using System;
using System.Collections.Generic;
using System.Linq;

namespace Caliburn.Micro
{
    /// <summary>
    /// Caliburn.Micro's IConductor also declares the ActivationProcessed event and extends IParent;
    /// this stub has neither.
    /// </summary>
    public interface IConductor
    {
        void ActivateItem(object item);
        void DeactivateItem(object item, bool close);
        void CloseItem(object item);
    }

    public abstract class ConductorBase<T> : Screen, IConductor where T : class
    {
        public abstract void ActivateItem(T item);
        public abstract void DeactivateItem(T item, bool close);

        public void CloseItem(T item)
        {
            DeactivateItem(item, true);
        }

        void IConductor.ActivateItem(object item)
        {
            ActivateItem((T)item);
        }

        void IConductor.DeactivateItem(object item, bool close)
        {
            DeactivateItem((T)item, close);
        }

        void IConductor.CloseItem(object item)
        {
            CloseItem((T)item);
        }

        protected virtual T EnsureItem(T newItem)
        {
            var child = newItem as IChild;
            if (child != null && child.Parent != this)
                child.Parent = this;
            return newItem;
        }

        /// <summary>Asks each item in turn; the first that refuses stops the close.</summary>
        protected static void CanCloseAll(IList<T> items, int index, Action<bool, IList<T>> done, List<T> closable)
        {
            // Caliburn.Micro delegates this check to a replaceable CloseStrategy; this stub's rule
            // is fixed.
            if (index >= items.Count)
            {
                done(closable.Count == items.Count, closable);
                return;
            }
            var guard = items[index] as IGuardClose;
            if (guard == null)
            {
                closable.Add(items[index]);
                CanCloseAll(items, index + 1, done, closable);
                return;
            }
            guard.CanClose(ok =>
            {
                if (ok)
                    closable.Add(items[index]);
                CanCloseAll(items, index + 1, done, closable);
            });
        }
    }

    public abstract class ConductorBaseWithActiveItem<T> : ConductorBase<T> where T : class
    {
        private T _activeItem;

        public T ActiveItem
        {
            get { return _activeItem; }
            set { ActivateItem(value); }
        }

        protected virtual void ChangeActiveItem(T newItem, bool closePrevious)
        {
            var deactivate = _activeItem as IDeactivate;
            if (deactivate != null)
                deactivate.Deactivate(closePrevious);

            newItem = EnsureItem(newItem);

            var activate = newItem as IActivate;
            if (IsActive && activate != null)
                activate.Activate();

            _activeItem = newItem;
            NotifyOfPropertyChange("ActiveItem");
        }
    }

    public class Conductor<T> : ConductorBaseWithActiveItem<T> where T : class
    {
        public override void ActivateItem(T item)
        {
            if (item != null && item.Equals(ActiveItem))
            {
                var activate = item as IActivate;
                if (IsActive && activate != null)
                    activate.Activate();
                return;
            }

            var current = ActiveItem;
            if (current == null)
            {
                ChangeActiveItem(item, true);
                return;
            }
            // Caliburn.Micro raises ActivationProcessed after each activation attempt, with false
            // when the current item refuses to close; this stub raises nothing in either case.
            CanCloseAll(new List<T> { current }, 0, (canClose, closable) =>
            {
                if (canClose)
                    ChangeActiveItem(item, true);
            }, new List<T>());
        }

        public override void DeactivateItem(T item, bool close)
        {
            if (item == null || !item.Equals(ActiveItem))
                return;

            CanCloseAll(new List<T> { item }, 0, (canClose, closable) =>
            {
                if (canClose)
                    ChangeActiveItem(default(T), close);
            }, new List<T>());
        }

        public override void CanClose(Action<bool> callback)
        {
            var current = ActiveItem;
            if (current == null)
            {
                callback(true);
                return;
            }
            CanCloseAll(new List<T> { current }, 0, (canClose, closable) => callback(canClose), new List<T>());
        }

        protected override void OnActivate()
        {
            var activate = ActiveItem as IActivate;
            if (activate != null)
                activate.Activate();
        }

        protected override void OnDeactivate(bool close)
        {
            var deactivate = ActiveItem as IDeactivate;
            if (deactivate != null)
                deactivate.Deactivate(close);
        }

        public class Collection
        {
            public class OneActive : ConductorBaseWithActiveItem<T>
            {
                private readonly BindableCollection<T> _items = new BindableCollection<T>();

                public OneActive()
                {
                    // Caliburn.Micro also clears Parent on removed items and sets it on all items
                    // after a Reset; here only NewItems get a Parent, so items added by AddRange,
                    // which raises Reset, get none.
                    _items.CollectionChanged += (s, e) =>
                    {
                        if (e.NewItems != null)
                            foreach (var item in e.NewItems.OfType<IChild>())
                                item.Parent = this;
                    };
                }

                public IObservableCollection<T> Items
                {
                    get { return _items; }
                }

                public override void ActivateItem(T item)
                {
                    if (item != null && item.Equals(ActiveItem))
                    {
                        var activate = item as IActivate;
                        if (IsActive && activate != null)
                            activate.Activate();
                        return;
                    }
                    ChangeActiveItem(item, false);
                }

                protected override T EnsureItem(T newItem)
                {
                    // Caliburn.Micro instead picks the item before the active one, or the second
                    // when the active one is first: with A, B, C and C active, this stub gives A,
                    // Caliburn.Micro B.
                    if (newItem == null)
                    {
                        // With nothing asked for, the next item after the one that left is shown.
                        newItem = _items.FirstOrDefault(i => !i.Equals(ActiveItem));
                    }
                    else if (!_items.Contains(newItem))
                    {
                        _items.Add(newItem);
                    }
                    return base.EnsureItem(newItem);
                }

                public override void DeactivateItem(T item, bool close)
                {
                    if (item == null)
                        return;

                    if (!close)
                    {
                        var deactivate = item as IDeactivate;
                        if (deactivate != null)
                            deactivate.Deactivate(false);
                        return;
                    }

                    CanCloseAll(new List<T> { item }, 0, (canClose, closable) =>
                    {
                        if (!canClose)
                            return;
                        if (item.Equals(ActiveItem))
                        {
                            var index = _items.IndexOf(item);
                            var next = _items.Count > 1 ? _items[index == 0 ? 1 : index - 1] : null;
                            ChangeActiveItem(next, true);
                        }
                        else
                        {
                            var deactivate = item as IDeactivate;
                            if (deactivate != null)
                                deactivate.Deactivate(true);
                        }
                        _items.Remove(item);
                    }, new List<T>());
                }

                public override void CanClose(Action<bool> callback)
                {
                    // When the active item is among those closed, Caliburn.Micro first activates a
                    // remaining item; this stub leaves ActiveItem on the removed item.
                    CanCloseAll(_items.ToList(), 0, (canClose, closable) =>
                    {
                        // Items that agreed are closed even when another refuses.
                        foreach (var item in closable.Where(i => !canClose))
                        {
                            var deactivate = item as IDeactivate;
                            if (deactivate != null)
                                deactivate.Deactivate(true);
                            _items.Remove(item);
                        }
                        callback(canClose);
                    }, new List<T>());
                }

                protected override void OnActivate()
                {
                    var activate = ActiveItem as IActivate;
                    if (activate != null)
                        activate.Activate();
                }

                protected override void OnDeactivate(bool close)
                {
                    if (close)
                    {
                        foreach (var item in _items.OfType<IDeactivate>().ToList())
                            item.Deactivate(true);
                        _items.Clear();
                    }
                    else
                    {
                        var deactivate = ActiveItem as IDeactivate;
                        if (deactivate != null)
                            deactivate.Deactivate(false);
                    }
                }
            }
        }
    }
}
