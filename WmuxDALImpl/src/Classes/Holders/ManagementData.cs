/*
 * Model holding the management SNMP user list; Clone gives a copy that can be edited without
 * changing this one.
 */
using System.Collections.Generic;
using System.Runtime.Serialization;
using WmuxDALIntefaces;

namespace WmuxDALImpl.Classes.Holders
{
    [DataContract]
    public class ManagementData : global::LogoFX.Data.Model, IManagementData, IClonable<IManagementData>
    {
        public List<ISnmpUser2> SnmpUsers { get; set; }

        public IManagementData Clone()
        {
            // Only the list is copied, not the users in it, so the clone can gain or lose entries
            // without changing this list. A null list stays null.
            return new ManagementData()
            {
                SnmpUsers = SnmpUsers != null
                ? new List<ISnmpUser2>(SnmpUsers)
                : null
            };
        }
    }
}
