/*
 * Bulk device configuration: a configuration file is read into a list of prioritized set orders
 * and then applied. One event reports whether parsing succeeded and carries a message, and the
 * other reports only whether the configuration run succeeded.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALIntefaces.Interfaces
{
    public interface IBulkConfigurationProcessController
    {
        event Action<bool, string> ConfigFileParsingFinished;
        event Action<bool> BulkConfigurationFinished;
        string PathToConfigFile { get; set; }
        List<IConfigSetOrder> ConfigOrdersList { get; }
        void ReadConfigurationFile(string filePath);
        void StartConfigurating();
    }
}
