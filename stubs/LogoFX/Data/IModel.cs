// Stands in for LogoFX.Data.IModel, IModel<T>, IHaveId<T> and ICanBeDirty (LogoFX library, not served).
using System;
using System.ComponentModel;

namespace LogoFX.Data
{
    /// <summary>A data object that tells when its properties change.</summary>
    public interface IModel : INotifyPropertyChanged
    {
    }

    /// <summary>An object identified by an id.</summary>
    public interface IHaveId<T> where T : IEquatable<T>
    {
        T Id { get; }
    }

    /// <summary>A data object with an id.</summary>
    public interface IModel<T> : IModel, IHaveId<T> where T : IEquatable<T>
    {
    }

    /// <summary>An object that knows whether it has unsaved changes (019 RuntimeSettings implements IsDirty and ClearDirty).</summary>
    public interface ICanBeDirty
    {
        bool IsDirty { get; }

        void ClearDirty();
    }
}
