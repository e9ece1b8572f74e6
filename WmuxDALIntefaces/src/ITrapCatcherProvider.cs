/*
 * Hands out ITrapCatcher instances by string prefix, one kind for the service and one for Dart,
 * and reports TrapPort. Dispose is a plain method, not IDisposable.
 */
namespace WmuxDALIntefaces
{
    public interface ITrapCatcherProvider
    {
        ITrapCatcher GetInstanceTrapCatcherService(string prefix);

        ITrapCatcher GetInstanceTrapCatcherDart(string prefix);
        int TrapPort { get; }

        void Dispose();
    }
}
