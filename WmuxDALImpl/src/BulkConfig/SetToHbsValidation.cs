/*
 * Validates a bulk-config value that must be set through the PTP link, and flags its order for
 * that path once it passes. The base empty-value check runs first, then a PTP data layer must
 * exist, and only then is the first order with a matching MIB name marked with IsSetToHbs.
 */
using System.Collections.Generic;
using System.Linq;
using Caliburn.Micro;
using WmuxDALIntefaces;

namespace WmuxDALImpl.BulkConfig
{
    internal class SetToHbsValidation : EmptyValueValidation
    {
        private string _mibName;
        private List<ConfigSetOrder> _orders;

        public SetToHbsValidation(List<ConfigSetOrder> orders, string mibName)
        {
            _orders = orders;
            _mibName = mibName;
        }

        public override void Validate(string mibValue)
        {

            base.Validate(mibValue);

                if (!string.IsNullOrEmpty(_errorDescription))
                {
                    return;
                }

                if (IoC.Get<IDataAccess>().PtpDataLayer == null)
                {
                    _errorDescription = "PTP link is required";
                    return;
                }

                // Only the first order with this MIB name is flagged; with no match the value
                // passes without flagging anything.
                if (_orders.Any(a => a.MibName.Equals(_mibName)))
                {
                    _orders.First(a => a.MibName.Equals(_mibName)).IsSetToHbs = true;
                }
        }
    }
}
