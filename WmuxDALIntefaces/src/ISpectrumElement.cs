/*
 * Groups two spectrum charts, AntenaA and AntenaB, under one uniquely named element that can also
 * render itself as a table row (ITableDataItem). It carries a title, notification text, a channel
 * count, a DualMode flag, an Updated flag with a matching SpectrumElementUpdated event, and Clear.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISpectrumElement : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>, ITableDataItem
    {
        event Action SpectrumElementUpdated;
        String UniqueName { get; set; }
        bool DualMode { get; set; }
        ISpectrumChart AntenaA { get; set; }
        ISpectrumChart AntenaB { get; set; }
        string Title { get; set; }
        string NotificationMessage { get; set; }
        bool Updated { get; set; }
        bool IsHighResolution { get; set; }
        int NumOfChannels { get; set; }
        void Clear();
    }
}
