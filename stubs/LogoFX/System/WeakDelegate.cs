// Stands in for System.WeakDelegate, which the LogoFX library put into namespace System
// (its callers share no LogoFX import, only System).
using System.Reflection;
using System.Runtime.CompilerServices;

namespace System
{
    /// <summary>
    /// Wraps a delegate so that it does not keep its target object alive: once the target is
    /// collected, calling the wrapper does nothing.
    /// </summary>
    public static class WeakDelegate
    {
        public static Action From(Action action)
        {
            var weak = new Weak(action);
            return weak.Strong != null ? action : () => weak.Invoke();
        }

        public static Action<T> From<T>(Action<T> action)
        {
            var weak = new Weak(action);
            return weak.Strong != null ? action : a => weak.Invoke(a);
        }

        public static Action<T1, T2> From<T1, T2>(Action<T1, T2> action)
        {
            var weak = new Weak(action);
            return weak.Strong != null ? action : (a, b) => weak.Invoke(a, b);
        }

        private sealed class Weak
        {
            private readonly WeakReference _target;
            private readonly MethodInfo _method;

            /// <summary>Set when the delegate must stay strong: static methods and compiler-made closures, which nothing else holds.</summary>
            public readonly Delegate Strong;

            public Weak(Delegate action)
            {
                if (action == null)
                    throw new ArgumentNullException(nameof(action));
                var target = action.Target;
                if (target == null || action.GetInvocationList().Length > 1 ||
                    target.GetType().IsDefined(typeof(CompilerGeneratedAttribute), false))
                {
                    Strong = action;
                    return;
                }
                _target = new WeakReference(target);
                _method = action.Method;
            }

            public void Invoke(params object[] args)
            {
                var target = _target.Target;
                if (target == null)
                    return;
                try
                {
                    _method.Invoke(target, args);
                }
                catch (TargetInvocationException e) when (e.InnerException != null)
                {
                    Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(e.InnerException).Throw();
                }
            }
        }
    }
}
