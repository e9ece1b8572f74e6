using System;
using WmuxDALIntefaces.Interfaces.BraneRex;

namespace BraneRex
{
    /// <summary>
    /// This class holds the parameters parsed
    /// from the command line.
    /// </summary>
    internal class ParsedCmdLineParams
    {
        public ApiParams ApiParamsParsed { get; set; }
        public Boolean ShowDeviceCredentials { get; set; }
        public String ErrorMessage { get; set; }

        /// <summary>
        /// A null parameter set and hidden credentials are the defaults until parsing fills them
        /// in.
        /// </summary>
        public ParsedCmdLineParams()
        {
            ApiParamsParsed = null;
            ShowDeviceCredentials = false;
        }
    }
}
