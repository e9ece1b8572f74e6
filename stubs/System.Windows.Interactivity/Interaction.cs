// Stands in for System.Windows.Interactivity's Interaction: the attached Behaviors and Triggers
// collections through which XAML attaches behaviors and triggers to an element.
using System.Collections.ObjectModel;

namespace System.Windows.Interactivity
{
    public static class Interaction
    {
        private static readonly DependencyProperty BehaviorsProperty =
            DependencyProperty.RegisterAttached("ShadowBehaviors", typeof(BehaviorCollection), typeof(Interaction), new PropertyMetadata(null));

        private static readonly DependencyProperty TriggersProperty =
            DependencyProperty.RegisterAttached("ShadowTriggers", typeof(TriggerCollection), typeof(Interaction), new PropertyMetadata(null));

        public static BehaviorCollection GetBehaviors(DependencyObject obj)
        {
            var behaviors = (BehaviorCollection)obj.GetValue(BehaviorsProperty);
            if (behaviors == null)
            {
                behaviors = new BehaviorCollection(obj);
                obj.SetValue(BehaviorsProperty, behaviors);
            }
            return behaviors;
        }

        public static TriggerCollection GetTriggers(DependencyObject obj)
        {
            var triggers = (TriggerCollection)obj.GetValue(TriggersProperty);
            if (triggers == null)
            {
                triggers = new TriggerCollection(obj);
                obj.SetValue(TriggersProperty, triggers);
            }
            return triggers;
        }
    }

    /// <summary>Attaches each item to the owner when added and detaches it when removed.</summary>
    public class AttachedCollection<T> : ObservableCollection<T> where T : IAttachedObject
    {
        private readonly DependencyObject _owner;

        internal AttachedCollection(DependencyObject owner)
        {
            _owner = owner;
        }

        /// <summary>
        /// Attaches each item to the owner fixed at construction and lets the same item be added
        /// twice, unlike the library's collection, which throws on a duplicate item.
        /// </summary>
        protected override void InsertItem(int index, T item)
        {
            base.InsertItem(index, item);
            item.Attach(_owner);
        }

        protected override void RemoveItem(int index)
        {
            this[index].Detach();
            base.RemoveItem(index);
        }

        protected override void ClearItems()
        {
            foreach (var item in this)
                item.Detach();
            base.ClearItems();
        }
    }

    public sealed class BehaviorCollection : AttachedCollection<Behavior>
    {
        internal BehaviorCollection(DependencyObject owner) : base(owner)
        {
        }
    }

    public sealed class TriggerCollection : AttachedCollection<TriggerBase>
    {
        internal TriggerCollection(DependencyObject owner) : base(owner)
        {
        }
    }
}
