using System.Windows.Input;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// This interface provides a basic API for HMR commands management.
    /// The HMR commands are located in a ContextCommandMenu component.
    /// An HMR command is an item in a context menu (right click) which represents an action
    /// that the user wants to perform.
    /// There are commands such as copy that are always enabled, however most commands are enabled
    /// only if certain conditions are met.
    /// For example, the Set All command is enabled only if there is something to set,
    /// for that object.
    /// </summary>
    public interface ICommandItem
    {
        /// <summary>
        /// Returns the name of the HMR command (e.g. "Set" "Sync MP" "Copy", etc).
        /// </summary>
        string Name { get; }

        /// <summary>
        /// Returns an image which represents this HMR command.
        /// </summary>
        object Icon { get; }

        /// <summary>
        /// Returns an ICommand that implements the action of the HMR command.
        /// </summary>
        ICommand Command { get; }
    }
}
