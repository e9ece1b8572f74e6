using System.Security;
using Dart.Snmp;
using Dart.Snmp.OID;
using WmuxCommonInterface.Enums;
using WmuxCommonInterface.Config;
using WmuxCommonInterface.Models;

using WmuxDALIntefaces.EquipmentSnmpMibLanguage;

using ServiceStarter;
using System.Windows.Forms;

using WmuxSnmpMng.Model;

namespace WmuxSnmpMng.Service
{
    public partial class Mib
    {
        /// <summary>
        /// Does no setup itself; any field initializers in the other parts of this class still run.
        /// </summary>
        public Mib()
        {
        }
    }
}
