/*
 * Wraps an ICommand as a selectable item with an optional display name, an icon object and a
 * settable tooltip; a null name makes DisplayName fall back to the base view model's value.
 */
using LogoFX.ViewModels;
using System.Windows.Input;

namespace PelveTro.Dialogs.ViewModels
{
    public class BuzzerModeItem : ObjectViewModel<ICommand>
    {
        private readonly string _name;

        private readonly object _icon;

        public BuzzerModeItem(ICommand command, string name, object icon)
            : base(command)
        {
            _name = name;
            _icon = icon;
        }

        public override string DisplayName
        {
            get { return _name ?? base.DisplayName; }
        }

        public object Icon
        {
            get { return _icon; }
        }

        public string ToolTip { get; set; }
    }
}
