/*
 * Root capability model, a bindable object whose only own member is the read-only AgentVersion
 * integer.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISupport : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        int AgentVersion { get; }   
    }
}
