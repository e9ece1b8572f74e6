/*
 * Read-only event log entry. All its fields are strings except severity, which is a trap type, and
 * a WPF foreground brush.
 */
using LogoFX.Data;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    public interface IEventLog : IModel
    {
        string Index { get; }

        string DateTime { get; }

        string Message { get; }

        string Source { get; }

        string Ip { get; }

        string IpV6 { get; }

        GlobalConsts.eTrapType Severity { get; }

        System.Windows.Media.SolidColorBrush ForeColor { get; }
    }
}
