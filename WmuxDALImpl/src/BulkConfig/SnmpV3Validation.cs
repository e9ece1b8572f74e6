/*
 * Passes a bulk-config value only when it is non-empty by the base check and the runtime settings
 * show SNMP working in V3 mode.
 */
using Caliburn.Micro;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxDALImpl.BulkConfig
{
    internal class SnmpV3Validation : EmptyValueValidation
    {
        public override void Validate(string mibValue)
        {

            base.Validate(mibValue);

                if (!string.IsNullOrEmpty(_errorDescription))
                {
                    return;
                }

                if (IoC.Get<IRuntimeSettings>().SnmpWorkingMode != GlobalConsts.SnmpMode.V3)
                {
                    _errorDescription = "SNMPv3 Connection is required";
                    return;
                }
        }
    }
}
