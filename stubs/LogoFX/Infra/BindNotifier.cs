// Stands in for LogoFX.Infra.BindNotifier (LogoFX library, not served).
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Windows;

namespace LogoFX.Infra
{
    /// <summary>
    /// Watches one property of an object and calls back with (new value, old value) when it
    /// changes. Like a binding, it also calls back once when it starts, when the current value is
    /// not null (old value null). Works on INotifyPropertyChanged objects and on WPF dependency
    /// properties.
    /// </summary>
    public static class BindNotifier
    {
        private static readonly ConditionalWeakTable<object, Dictionary<string, List<Watcher>>> Watchers =
            new ConditionalWeakTable<object, Dictionary<string, List<Watcher>>>();

        public static void NotifyOn<T>(T source, string propertyName, Action<object, object> callback)
        {
            if (source == null)
                throw new ArgumentNullException(nameof(source));
            var watcher = new Watcher(source, propertyName, callback);
            var byName = Watchers.GetOrCreateValue(source);
            lock (byName)
            {
                if (!byName.TryGetValue(propertyName, out var list))
                    byName[propertyName] = list = new List<Watcher>();
                list.Add(watcher);
            }
            watcher.Start();
        }

        /// <summary>Stops every watch on that property of the object.</summary>
        public static void UnNotifyOn<T>(T source, string propertyName)
        {
            if (source == null || !Watchers.TryGetValue(source, out var byName))
                return;
            List<Watcher> list;
            lock (byName)
            {
                if (!byName.TryGetValue(propertyName, out list))
                    return;
                byName.Remove(propertyName);
            }
            foreach (var watcher in list)
                watcher.Stop();
        }

        private sealed class Watcher
        {
            private readonly object _source;
            private readonly string _propertyName;
            private readonly Action<object, object> _callback;
            private readonly PropertyInfo _property;
            private object _lastValue;
            private bool _stopped;
            private EventHandler _dependencyHandler;

            public Watcher(object source, string propertyName, Action<object, object> callback)
            {
                _source = source;
                _propertyName = propertyName;
                _callback = callback;
                _property = source.GetType().GetProperty(propertyName, BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.FlattenHierarchy);
            }

            public void Start()
            {
                if (_source is INotifyPropertyChanged notifying)
                    notifying.PropertyChanged += SourcePropertyChanged;
                else
                    StartDependencyProperty();
                Check();
            }

            public void Stop()
            {
                _stopped = true;
                if (_source is INotifyPropertyChanged notifying)
                    notifying.PropertyChanged -= SourcePropertyChanged;
                else if (_dependencyHandler != null)
                    StopDependencyProperty();
            }

            private void SourcePropertyChanged(object sender, PropertyChangedEventArgs e)
            {
                if (string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == _propertyName)
                    Check();
            }

            private void Check()
            {
                if (_stopped)
                    return;
                object value = Read();
                object old = _lastValue;
                if (Equals(value, old))
                    return;
                _lastValue = value;
                _callback(value, old);
            }

            private object Read()
            {
                if (_property != null && _property.GetIndexParameters().Length == 0)
                    return _property.GetValue(_source, null);
                return ReadDependencyProperty();
            }

            [MethodImpl(MethodImplOptions.NoInlining)]
            private void StartDependencyProperty()
            {
                var descriptor = DependencyPropertyDescriptor.FromName(_propertyName, _source.GetType(), _source.GetType());
                if (descriptor == null)
                    throw new ArgumentException("No property " + _propertyName + " on " + _source.GetType(), "propertyName");
                _dependencyHandler = (s, e) => Check();
                descriptor.AddValueChanged(_source, _dependencyHandler);
            }

            [MethodImpl(MethodImplOptions.NoInlining)]
            private void StopDependencyProperty()
            {
                var descriptor = DependencyPropertyDescriptor.FromName(_propertyName, _source.GetType(), _source.GetType());
                descriptor?.RemoveValueChanged(_source, _dependencyHandler);
            }

            [MethodImpl(MethodImplOptions.NoInlining)]
            private object ReadDependencyProperty()
            {
                var descriptor = _source is DependencyObject
                    ? DependencyPropertyDescriptor.FromName(_propertyName, _source.GetType(), _source.GetType())
                    : null;
                return descriptor == null ? null : descriptor.GetValue(_source);
            }
        }
    }
}
