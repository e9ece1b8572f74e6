// Stands in for Caliburn.Micro's synchronous screen API: IScreen and the interfaces it joins,
// ViewAware and Screen (OnActivate/OnDeactivate(bool)/OnViewLoaded overrides, CanClose(Action<bool>),
// TryClose()). The served Caliburn.Micro.Core 5 has only the async form of these.
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;

namespace Caliburn.Micro
{
    public interface IHaveDisplayName
    {
        string DisplayName { get; set; }
    }

    public interface IActivate
    {
        bool IsActive { get; }
        void Activate();
    }

    public interface IDeactivate
    {
        void Deactivate(bool close);
    }

    public interface IClose
    {
        void TryClose();
    }

    public interface IGuardClose : IClose
    {
        void CanClose(Action<bool> callback);
    }

    public interface IChild
    {
        object Parent { get; set; }
    }

    public interface IScreen : IHaveDisplayName, IActivate, IDeactivate, IGuardClose, INotifyPropertyChangedEx
    {
    }

    public interface IViewAware
    {
        void AttachView(object view, object context = null);
        object GetView(object context = null);
    }

    /// <summary>Keeps the views shown for this model and calls OnViewLoaded when one has loaded.</summary>
    public class ViewAware : PropertyChangedBase, IViewAware
    {
        private readonly Dictionary<object, object> _views = new Dictionary<object, object>();
        private static readonly object DefaultContext = new object();

        public void AttachView(object view, object context = null)
        {
            _views[context ?? DefaultContext] = view;
            var element = view as FrameworkElement;
            if (element != null)
            {
                if (element.IsLoaded)
                    OnViewLoaded(view);
                else
                {
                    RoutedEventHandler handler = null;
                    handler = (s, e) => { element.Loaded -= handler; OnViewLoaded(view); };
                    element.Loaded += handler;
                }
            }
        }

        public virtual object GetView(object context = null)
        {
            object view;
            _views.TryGetValue(context ?? DefaultContext, out view);
            return view;
        }

        protected IEnumerable<object> Views
        {
            get { return _views.Values; }
        }

        protected virtual void OnViewLoaded(object view)
        {
        }
    }

    public class Screen : ViewAware, IScreen, IChild
    {
        private bool _isActive;
        private bool _wasActivated;
        private object _parent;
        private string _displayName;

        public Screen()
        {
            _displayName = GetType().FullName;
        }

        public virtual object Parent
        {
            get { return _parent; }
            set { _parent = value; NotifyOfPropertyChange("Parent"); }
        }

        public virtual string DisplayName
        {
            get { return _displayName; }
            set { _displayName = value; NotifyOfPropertyChange("DisplayName"); }
        }

        public bool IsActive
        {
            get { return _isActive; }
            private set { _isActive = value; NotifyOfPropertyChange("IsActive"); }
        }

        void IActivate.Activate()
        {
            if (IsActive)
                return;

            IsActive = _wasActivated = true;
            OnActivate();
        }

        void IDeactivate.Deactivate(bool close)
        {
            // A screen that was shown once and is now inactive is still told when it closes, once.
            if (IsActive || (close && _wasActivated))
            {
                IsActive = false;
                if (close)
                    _wasActivated = false;
                OnDeactivate(close);
            }
        }

        protected virtual void OnActivate()
        {
        }

        protected virtual void OnDeactivate(bool close)
        {
        }

        /// <summary>Asks whether the screen may close; the answer goes to the callback.</summary>
        public virtual void CanClose(Action<bool> callback)
        {
            callback(true);
        }

        /// <summary>Closes through the conductor that holds this screen, else closes its window.</summary>
        public void TryClose()
        {
            TryClose(null);
        }

        public virtual void TryClose(bool? dialogResult)
        {
            var conductor = Parent as IConductor;
            if (conductor != null)
            {
                conductor.CloseItem(this);
                return;
            }

            CloseViews(dialogResult);
        }

        /// <summary>Closes the first window among the views (kept apart so that code without WPF never loads it).</summary>
        private void CloseViews(bool? dialogResult)
        {
            foreach (var view in Views.ToList())
            {
                var window = view as Window ?? (view is DependencyObject ? Window.GetWindow((DependencyObject)view) : null);
                if (window == null)
                    continue;
                if (dialogResult != null)
                {
                    try
                    {
                        // Only a window shown as a dialog takes a result; any other is closed.
                        window.DialogResult = dialogResult;
                        return;
                    }
                    catch (InvalidOperationException)
                    {
                    }
                }
                window.Close();
                return;
            }
        }
    }
}
