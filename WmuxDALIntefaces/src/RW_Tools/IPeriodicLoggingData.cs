/*
 * Per-device logging record: an IP address, SNMP inventory as key-value pairs, and configuration
 * keys each mapped to a list of strings.
 */
using System.Collections.Generic;

namespace WmuxDALIntefaces.RW_Tools
{
  public interface IPeriodicLoggingData
  {
    string Ip { get; set; }
    Dictionary<string, string> SnmpInventory { get; set; }
    Dictionary<string, List<string>> Configuration { get; set; }
  }
}
