/*
 * Wraps a command as a selectable list item that carries a display name, an icon and a settable
 * tooltip for binding.
 */
namespace PelveTro.Dialogs.ViewModels.PerformanceMonitor
{
    using System.Windows.Input;
    using LogoFX.ViewModels;
    using Caliburn.Micro;
    using WmuxDALIntefaces.Interfaces;

    public class PerfMonitorSelectionItem : ObjectViewModel<ICommand>
    {
        public PerfMonitorSelectionItem(ICommand command, string name, object icon)
            :base(command)
        {
            _name = name;
            _icon = icon;
        }

        public override string DisplayName
        {
            // Falls back to the base display name when the constructor was given a null name.
            get { return _name ?? base.DisplayName; }
        }

        public object Icon
        {
            get { return _icon; }
        }
        public string ToolTip { get; set; }

        private readonly string _name;
        private readonly object _icon;
    }
}
