/*
 * Declares one part of a partial class with a public parameterless constructor whose body is
 * empty.
 */
using System.Security;
using Dart.Snmp;
using Dart.Snmp.OID;


using static MultiServiceStarter.ServiceStarter;
using System.Windows.Forms;


namespace WmuxSnmpMng.Service
{
    public partial class Mib
    {
        public Mib()
        {
        }
    }
}
