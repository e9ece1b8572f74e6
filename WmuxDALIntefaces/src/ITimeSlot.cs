/*
 * One indexed time slot with read-only upload and download doubles and two separate enable flags,
 * IsEnabled and IsEnabledUL.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ITimeSlot : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        int Index { get; }
        double Upload { get; }
        double Download { get; }
        bool IsEnabled { get; }
        bool IsEnabledUL { get; }
    }
}
