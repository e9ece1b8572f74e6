/*
 * Wraps one HSS sync protocol, fixed at construction, together with a converter that turns it into
 * display text.
 */
using System;
using WmuxCommonCS;
using WmuxDALCommon.Converters;

namespace WmuxBusinessLogic
{
    public class HssProtocol
    {
        private readonly HssProtocolsConverter _hssProtocolConverter;  
        private GlobalConsts.HssSyncProtocols _currentProtocol;

        public HssProtocol(GlobalConsts.HssSyncProtocols protocol)
        {
            _hssProtocolConverter = new HssProtocolsConverter();
            _currentProtocol = protocol;
        }

        /// <summary>
        /// Converts on every read, passing null for the other three converter arguments.
        /// </summary>
        public String ProtocolDisplayValue
        {   get{ return _hssProtocolConverter.Convert(_currentProtocol, null, null, null).ToString();}    }

        public GlobalConsts.HssSyncProtocols CurrentProtocol { get { return _currentProtocol; } }
    }
}
