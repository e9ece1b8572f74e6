/*
 * Holds an event handler of type T together with a string-keyed set of SNMP variable results.
 */
using System.Collections.Generic;
using WmuxCommonCS;

namespace WmuxDALCommon
{
    internal class CDataUpdateResults<T>
    {
        internal T EventHandler;

        internal Dictionary<string, SNMPVariable> Results { get; set; }
    }
}
