// Stands in for Caliburn.Micro's Execute: runs an action on the UI thread. Until the bootstrapper
// calls InitializeWithDispatcher the action runs in place, so code without WPF (and under Mono,
// which has none) never touches a WPF type here.
using System;
using System.Windows.Threading;

namespace Caliburn.Micro
{
    public static class Execute
    {
        private static Action<Action> _executor = action => action();
        private static Action<Action> _beginExecutor = action => action();

        /// <summary>Sends later actions to the dispatcher of the calling (UI) thread.</summary>
        public static void InitializeWithDispatcher()
        {
            var dispatcher = Dispatcher.CurrentDispatcher;
            _executor = action =>
            {
                if (dispatcher.CheckAccess())
                    action();
                else
                    dispatcher.Invoke(action);
            };
            _beginExecutor = action =>
            {
                if (dispatcher.CheckAccess())
                    action();
                else
                    dispatcher.BeginInvoke(action);
            };
        }

        public static void OnUIThread(this Action action)
        {
            _executor(action);
        }

        public static void BeginOnUIThread(this Action action)
        {
            _beginExecutor(action);
        }
    }
}
