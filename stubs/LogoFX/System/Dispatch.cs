// Stands in for System.Windows.Threading.Dispatch, which the LogoFX library put into that namespace
// (callers write System.Windows.Threading.Dispatch.OnUiThread, and several import no LogoFX namespace).
using System.Runtime.CompilerServices;

namespace System.Windows.Threading
{
    /// <summary>
    /// Runs an action on the UI thread: the WPF application's dispatcher when there is one, else the
    /// thread of the last opened Windows Forms form (the one in use), else in place.
    /// </summary>
    public static class Dispatch
    {
        private static bool _noWpf;

        /// <summary>Runs the action on the UI thread and waits for it.</summary>
        public static void OnUiThread(Action action)
        {
            if (action == null)
                return;
            if (TryWpf(action, false))
                return;
            if (TryWinForms(action, false))
                return;
            action();
        }

        /// <summary>Queues the action on the UI thread and returns at once (in place when there is no UI thread).</summary>
        public static void BeginOnUiThread(Action action)
        {
            if (action == null)
                return;
            if (TryWpf(action, true))
                return;
            if (TryWinForms(action, true))
                return;
            action();
        }

        private static bool TryWpf(Action action, bool async)
        {
            if (_noWpf)
                return false;
            try
            {
                return RunOnWpfDispatcher(action, async);
            }
            catch (Exception e) when (e is TypeLoadException || e is IO.FileNotFoundException || e is IO.FileLoadException)
            {
                // No WPF here (e.g. Mono): use the other ways from now on.
                _noWpf = true;
                return false;
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static bool RunOnWpfDispatcher(Action action, bool async)
        {
            var application = Application.Current;
            var dispatcher = application == null ? null : application.Dispatcher;
            if (dispatcher == null || dispatcher.HasShutdownStarted)
                return false;
            if (dispatcher.CheckAccess())
            {
                action();
                return true;
            }
            if (async)
                dispatcher.BeginInvoke(action);
            else
                dispatcher.Invoke(action);
            return true;
        }

        private static bool TryWinForms(Action action, bool async)
        {
            Forms.Control target = null;
            var forms = Forms.Application.OpenForms;
            lock (forms)
            {
                if (forms.Count > 0)
                    target = forms[forms.Count - 1];
            }
            if (target == null || target.IsDisposed || !target.IsHandleCreated)
                return false;
            if (!target.InvokeRequired)
            {
                action();
                return true;
            }
            if (async)
                target.BeginInvoke(action);
            else
                target.Invoke(action);
            return true;
        }
    }
}
