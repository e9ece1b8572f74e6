/*
 * Bindable pairing of an eTrapType severity with the WPF foreground Color used to show it.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;
using System.Windows.Media;
using static WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ITrapSeverityColor : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>
    {
        eTrapType Severity { get; set; }
        Color ForeColor { get; set; }

    }
}
