using System.Collections.Generic;
using System.ComponentModel;
using LogoFX.Data;
using WmuxCommonCS.Resources;

namespace WmuxDALIntefaces
{
    /// <summary>
    /// Holds the SNMP user list.
    /// </summary>
    public interface IManagementData :IModel, INotifyPropertyChanged,IHaveId<int>, IClonable<IManagementData>
    { 
        List<ISnmpUser2> SnmpUsers { get; }
    }
}
