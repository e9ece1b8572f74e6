/*
 * Singleton service that registers progress reporters and their double-valued update callbacks
 * under string keys and removes them by key.
 */
using System;
using WmuxDALIntefaces;

namespace PelveTro.Extensions
{
    public interface IProgressReporterService : ISingletoneService, IDisposable
    {
        void Register(string key, IProgressReporter progressReporter, Action<double> updateCallback);
        void Deregister(string key);
    }
}
