// Stands in for System.Windows.Interactivity's TriggerAction, TriggerAction<T>, TriggerBase and
// EventTrigger: a trigger attached to an element runs its actions' Invoke(parameter) when it fires;
// EventTrigger fires on the named event of the element.
using System;
using System.Collections.ObjectModel;
using System.Reflection;
using System.Windows.Markup;

namespace System.Windows.Interactivity
{
    public abstract class TriggerAction : DependencyObject, IAttachedObject
    {
        private readonly Type _associatedType;
        private DependencyObject _associatedObject;

        internal TriggerAction(Type associatedType)
        {
            _associatedType = associatedType;
        }

        protected DependencyObject AssociatedObject
        {
            get { return _associatedObject; }
        }

        DependencyObject IAttachedObject.AssociatedObject
        {
            get { return _associatedObject; }
        }

        /// <summary>
        /// Always calls Invoke here; the library's TriggerAction has an IsEnabled property and
        /// skips Invoke while it is false.
        /// </summary>
        internal void CallInvoke(object parameter)
        {
            Invoke(parameter);
        }

        protected abstract void Invoke(object parameter);

        /// <summary>
        /// Rebinds an action that is already attached elsewhere, where the library throws instead.
        /// </summary>
        public void Attach(DependencyObject dependencyObject)
        {
            if (dependencyObject != null && !_associatedType.IsInstanceOfType(dependencyObject))
                throw new InvalidOperationException("The action cannot be attached to a " + dependencyObject.GetType().Name + ".");
            _associatedObject = dependencyObject;
            OnAttached();
        }

        public void Detach()
        {
            OnDetaching();
            _associatedObject = null;
        }

        protected virtual void OnAttached()
        {
        }

        protected virtual void OnDetaching()
        {
        }
    }

    public abstract class TriggerAction<T> : TriggerAction where T : DependencyObject
    {
        protected TriggerAction() : base(typeof(T))
        {
        }

        protected new T AssociatedObject
        {
            get { return (T)base.AssociatedObject; }
        }
    }

    [ContentProperty("Actions")]
    public abstract class TriggerBase : DependencyObject, IAttachedObject
    {
        private readonly ObservableCollection<TriggerAction> _actions = new ObservableCollection<TriggerAction>();
        private DependencyObject _associatedObject;

        protected TriggerBase()
        {
            _actions.CollectionChanged += (s, e) =>
            {
                if (_associatedObject == null)
                    return;
                if (e.NewItems != null)
                    foreach (TriggerAction action in e.NewItems)
                        action.Attach(_associatedObject);
                if (e.OldItems != null)
                    foreach (TriggerAction action in e.OldItems)
                        action.Detach();
            };
        }

        public Collection<TriggerAction> Actions
        {
            get { return _actions; }
        }

        public DependencyObject AssociatedObject
        {
            get { return _associatedObject; }
        }

        public void Attach(DependencyObject dependencyObject)
        {
            _associatedObject = dependencyObject;
            foreach (var action in _actions)
                action.Attach(dependencyObject);
            OnAttached();
        }

        public void Detach()
        {
            OnDetaching();
            foreach (var action in _actions)
                action.Detach();
            _associatedObject = null;
        }

        protected virtual void OnAttached()
        {
        }

        protected virtual void OnDetaching()
        {
        }

        /// <summary>
        /// Runs each action in order, without the library's cancellable PreviewInvoke event.
        /// </summary>
        protected void InvokeActions(object parameter)
        {
            foreach (var action in _actions)
                action.CallInvoke(parameter);
        }
    }

    public class EventTrigger : TriggerBase
    {
        private Delegate _handler;
        private EventInfo _event;

        public EventTrigger()
        {
            EventName = "Loaded";
        }

        public EventTrigger(string eventName)
        {
            EventName = eventName;
        }

        /// <summary>
        /// A plain property in this stub, so a change after attaching is not picked up; the
        /// library's EventName is a dependency property whose change moves the handler to the new
        /// event.
        /// </summary>
        public string EventName { get; set; }

        protected override void OnAttached()
        {
            _event = AssociatedObject.GetType().GetEvent(EventName);
            if (_event == null)
                throw new ArgumentException("The element has no event named " + EventName + ".");
            var method = typeof(EventTrigger).GetMethod("OnEvent", BindingFlags.NonPublic | BindingFlags.Instance);
            _handler = Delegate.CreateDelegate(_event.EventHandlerType, this, method);
            _event.AddEventHandler(AssociatedObject, _handler);
        }

        protected override void OnDetaching()
        {
            if (_event != null && _handler != null)
                _event.RemoveEventHandler(AssociatedObject, _handler);
        }

        private void OnEvent(object sender, EventArgs e)
        {
            InvokeActions(e);
        }
    }
}
