using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// A service that aggregates available commands for the HMR object.
    /// </summary>
    public interface ICommandsService
    {
        /// <summary>
        /// Returns the list with HMR commands for the object.
        /// </summary>
        IList<ICommandItem> CommandsList { get;}

        /// <summary>
        /// Returns the type of HMR.
        /// </summary>
        GlobalConsts.SelectionRestriction Restriction { get; set; }
    }
}
