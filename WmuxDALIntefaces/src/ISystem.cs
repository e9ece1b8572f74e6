/*
 * Bindable, cloneable set of system identity strings: object id, description, contact, up-time,
 * name, location, sector id and link password.
 */
using System;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface ISystem : IModel<Int32>, INotifyPropertyChanged, IHaveId<Int32>, IClonable<ISystem>
    {
        String SysObjectId { get; set; }
        String SysDescription { get; set; }
        String SysContact { get; set; }
        /// <summary>
        /// Held as a string rather than a TimeSpan, so any time arithmetic must parse it first.
        /// </summary>
        String SysUpTime { get; set; }
        String SysName { get; set; }
        String SysLocation { get; set; }
        String SectorId { get; set; }
        String LinkPassword { get; set; }

    }
}
