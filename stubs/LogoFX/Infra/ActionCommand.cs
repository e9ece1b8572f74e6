// Stands in for LogoFX.Infra.ActionCommand and ActionCommand<T> (LogoFX library, not served).
using System;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Runtime.CompilerServices;
using System.Windows.Input;

namespace LogoFX.Infra
{
    /// <summary>
    /// ICommand built fluently: ActionCommand.When(canExecute).Do(execute), or ActionCommand.Do(execute).
    /// CanExecuteChanged fires on Requery, on the watched property or collection changes, and (in WPF)
    /// whenever CommandManager asks commands to re-query.
    /// </summary>
    public class ActionCommand : ICommand
    {
        private readonly Func<bool> _canExecute;
        private readonly Action _execute;
        private EventHandler _canExecuteChanged;

        public ActionCommand(Action execute) : this(null, execute) { }

        public ActionCommand(Func<bool> canExecute, Action execute)
        {
            _canExecute = canExecute;
            _execute = execute;
        }

        public sealed class Condition
        {
            private readonly Func<bool> _canExecute;

            internal Condition(Func<bool> canExecute)
            {
                _canExecute = canExecute;
            }

            public ActionCommand Do(Action execute)
            {
                return new ActionCommand(_canExecute, execute);
            }
        }

        public static Condition When(Func<bool> canExecute)
        {
            return new Condition(canExecute);
        }

        public static ActionCommand Do(Action execute)
        {
            return new ActionCommand(null, execute);
        }

        /// <summary>Re-queries CanExecute when the source raises PropertyChanged (for the named property, or for any when null).</summary>
        public ActionCommand RequeryOnPropertyChanged(INotifyPropertyChanged source, string propertyName = null)
        {
            CommandRequery.OnPropertyChanged(source, propertyName, Requery);
            return this;
        }

        public ActionCommand RequeryOnCollectionChanged(INotifyCollectionChanged source)
        {
            source.CollectionChanged += (s, e) => Requery();
            return this;
        }

        public void Requery()
        {
            _canExecuteChanged?.Invoke(this, EventArgs.Empty);
        }

        public bool CanExecute(object parameter)
        {
            return _canExecute == null || _canExecute();
        }

        public void Execute(object parameter)
        {
            if (CanExecute(parameter))
                _execute?.Invoke();
        }

        public event EventHandler CanExecuteChanged
        {
            add
            {
                _canExecuteChanged += value;
                CommandRequery.Subscribe(value);
            }
            remove
            {
                _canExecuteChanged -= value;
                CommandRequery.Unsubscribe(value);
            }
        }
    }

    /// <summary>ICommand with a parameter of type T, built like ActionCommand.</summary>
    public class ActionCommand<T> : ICommand
    {
        private readonly Func<T, bool> _canExecute;
        private readonly Action<T> _execute;
        private EventHandler _canExecuteChanged;

        public ActionCommand(Action<T> execute) : this(null, execute) { }

        public ActionCommand(Func<T, bool> canExecute, Action<T> execute)
        {
            _canExecute = canExecute;
            _execute = execute;
        }

        public sealed class Condition
        {
            private readonly Func<T, bool> _canExecute;

            internal Condition(Func<T, bool> canExecute)
            {
                _canExecute = canExecute;
            }

            public ActionCommand<T> Do(Action<T> execute)
            {
                return new ActionCommand<T>(_canExecute, execute);
            }
        }

        public static Condition When(Func<T, bool> canExecute)
        {
            return new Condition(canExecute);
        }

        public static ActionCommand<T> Do(Action<T> execute)
        {
            return new ActionCommand<T>(null, execute);
        }

        public ActionCommand<T> RequeryOnPropertyChanged(INotifyPropertyChanged source, string propertyName = null)
        {
            CommandRequery.OnPropertyChanged(source, propertyName, Requery);
            return this;
        }

        public ActionCommand<T> RequeryOnCollectionChanged(INotifyCollectionChanged source)
        {
            source.CollectionChanged += (s, e) => Requery();
            return this;
        }

        public void Requery()
        {
            _canExecuteChanged?.Invoke(this, EventArgs.Empty);
        }

        private static T Cast(object parameter)
        {
            return parameter is T value ? value : default(T);
        }

        public bool CanExecute(object parameter)
        {
            return _canExecute == null || _canExecute(Cast(parameter));
        }

        public void Execute(object parameter)
        {
            if (CanExecute(parameter))
                _execute?.Invoke(Cast(parameter));
        }

        public event EventHandler CanExecuteChanged
        {
            add
            {
                _canExecuteChanged += value;
                CommandRequery.Subscribe(value);
            }
            remove
            {
                _canExecuteChanged -= value;
                CommandRequery.Unsubscribe(value);
            }
        }
    }

    internal static class CommandRequery
    {
        public static void OnPropertyChanged(INotifyPropertyChanged source, string propertyName, Action requery)
        {
            source.PropertyChanged += (s, e) =>
            {
                if (propertyName == null || string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == propertyName)
                    requery();
            };
        }

        // CommandManager is WPF's; the handlers are only added by WPF bindings, so WPF is loaded there.
        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void Subscribe(EventHandler handler)
        {
            CommandManager.RequerySuggested += handler;
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        public static void Unsubscribe(EventHandler handler)
        {
            CommandManager.RequerySuggested -= handler;
        }
    }
}
