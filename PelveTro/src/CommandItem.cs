/*
 * Immutable holder that pairs an ICommand with a display name and an icon object, exposing them
 * through ICommandItem.
 */
using System.Windows.Input;

using WmuxDALIntefaces;

namespace PelveTro
{
    public class CommandItem : ICommandItem
    {
        #region Variables
        private readonly string _name;
        private readonly object _icon;
        private readonly ICommand _coomand;
        #endregion

        #region Constructors
        /// <summary>
        /// All three values are stored as given with no null checks, and they cannot change after
        /// construction.
        /// </summary>
        public CommandItem(ICommand command, string name, object icon)
        {
            _name = name;
            _icon = icon;
            _coomand = command;
        }
        #endregion

        #region ICommandItem Members
        public string Name
        {
            get { return _name; }
        }

        public object Icon
        {
            get { return _icon; }
        }

        public ICommand Command
        {
            get { return _coomand; }
        }
        #endregion
    }
}
