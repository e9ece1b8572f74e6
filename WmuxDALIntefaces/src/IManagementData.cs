/*
 * Wraps a read-only list of SNMP users in a bindable, cloneable model.
 */
using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IManagementData :IModel, INotifyPropertyChanged,IHaveId<int>, IClonable<IManagementData>
    { 
        List<ISnmpUser2> SnmpUsers { get; }
    }
}
