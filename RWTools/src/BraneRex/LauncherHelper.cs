/*
 * Builds a command line from the first device-access entry of the API parameters and starts an
 * external manager program with it, chosen by a global company setting. RunManagerNew adds either
 * SNMP v3 credentials or community strings, then the target IP, then a proxy address when one is
 * set and the device does not answer a ping. Each value passes through QuoteArg so it arrives as
 * one argument. Errors while choosing or starting the program are logged, not thrown.
 */
using System;
using System.Diagnostics;
using System.IO;
using System.Net.NetworkInformation;
using System.Text;
using WmuxDALIntefaces.Interfaces.BraneRex;
using WmuxCommonCS;

namespace BraneRex
{
    class LauncherHelper
    {
        private const String LACK_OF_COMMAND_LINE_ARGS = "LauncherHelper: Lack of command line parameters.";
        private const String FAILED_TO_EXECUTE = "LauncherHelper: Failed to Execute external program.";
		private const String WRONG_COMMAN_LINE_PARAMETERS = "LauncherHelper: Wrong command line parameters.";
		private const string CURRENT_PLATFORM_NOT_SUPPORTED = "The current platform is not supported";
		private const int SERVER_PORT = 9224;
		private const string LOCL_HOST = "localhost";

		/// <summary>
        /// Execute Seltavel and create command line according to the apiData that 
        /// comming from args[]
        /// </summary>
        /// <param name="apiData">Api data parameters</param>
        public static void RunManagerNew(ApiParams apiData)
        {
            StringBuilder cmdLineBuilder = new StringBuilder();

            // Only the first entry is used; an empty list throws here, outside the try block.
            DevicesAccess devicesAccess = apiData.DevicesAccess[0];

            // The match is exact and case-sensitive, so any other protocol text falls back to
            // community strings.
            if (devicesAccess.Protocol == "snmpV3")
            {
                cmdLineBuilder.Append(" -v ").Append("V3");
                cmdLineBuilder.Append(" -u ").Append(QuoteArg(devicesAccess.AuthUsername));
                cmdLineBuilder.Append(" -p ").Append(QuoteArg(devicesAccess.AuthPassword));
                cmdLineBuilder.Append(" -au ").Append(QuoteArg(devicesAccess.AuthType));
                cmdLineBuilder.Append(" -en ").Append(QuoteArg(devicesAccess.EncryptType));
            }
            else
            {
                // A null or empty community leaves its switch out instead of passing an empty
                // value.
                if (!String.IsNullOrEmpty(devicesAccess.ReadCommunity))
                {
					cmdLineBuilder.Append(" -r ").Append(QuoteArg(devicesAccess.ReadCommunity));
                }
                if (!String.IsNullOrEmpty(devicesAccess.WriteCommunity))
                {
					cmdLineBuilder.Append(" -w ").Append(QuoteArg(devicesAccess.WriteCommunity));
                }
            }
			// Ip Address
			cmdLineBuilder.Append(" -t ").Append(QuoteArg(devicesAccess.Ip));
			// The proxy is added only when it is set and a direct ping to the device fails.
			if (!String.IsNullOrEmpty(apiData.ProxyIp))
            {
                bool isPing = false;
                using (var ping1 = new Ping())
                {
                    try
                    {
                        // A non-success status or a PingException leaves isPing false, so the -s
                        // switch is added.
                        isPing = (ping1.Send(devicesAccess.Ip).Status == IPStatus.Success);
                    }
                    catch (PingException)
                    { }
                }

                // This changes the caller's ApiParams in place, and only for exactly lowercase
                // "localhost".
                if (apiData.ProxyIp.Equals(LOCL_HOST))
                {
                    apiData.ProxyIp = "127.0.0.1";
                }
				if (!isPing)
                {
					cmdLineBuilder.Append(" -s ").Append(QuoteArg(apiData.ProxyIp));
                }
            }

            try
            {
                string filePath;
                // An unrecognized company value is logged and the method returns without starting
                // anything.
                if (GlobalConsts.WmuxCompany.Equals("RENRELOR"))
                {
                    filePath = Path.Combine(GlobalMethods.GetNmsServicePath(), "RENRELORManager.exe");
                }
				else if (GlobalConsts.WmuxCompany.Equals("TALSANIA"))
				{
					filePath = Path.Combine(GlobalMethods.GetNmsServicePath(), "LinkManager.exe");
				}
                else if (GlobalConsts.WmuxCompany.Equals("Northwind Networks"))
                {
                    filePath = Path.Combine(GlobalMethods.GetNmsServicePath(), "AirMuxManager.exe");
                }
                else
                {
                    ErrorLogger.AddToLog(WRONG_COMMAN_LINE_PARAMETERS, string.Empty);
                    return;
                }

                Process extProc = new Process();
                extProc.StartInfo.FileName = filePath;
                extProc.StartInfo.Arguments = cmdLineBuilder.ToString();
                // Start returns without waiting for the program to exit.
                extProc.StartInfo.UseShellExecute = true;
                extProc.StartInfo.WindowStyle = ProcessWindowStyle.Hidden;
                extProc.StartInfo.CreateNoWindow = true;
                extProc.Start();
            }
            catch (Exception ex)
            {
                // The stack trace is logged together with the message.
                ErrorLogger.AddToLog(FAILED_TO_EXECUTE, ex.Message + ex.StackTrace);
            }
        }

        /// <summary>
        /// Quote a command line argument so that it is passed as a single value
        /// </summary>
        private static string QuoteArg(object value)
        {
            string text = Convert.ToString(value);
            // Values with no space, tab or double quote go through unchanged; null or an empty
            // value becomes "", so its switch still gets a value of its own.
            if (!String.IsNullOrEmpty(text) && text.IndexOfAny(new[] { ' ', '\t', '"' }) < 0)
            {
                return text;
            }

            StringBuilder quoted = new StringBuilder("\"");
            int backslashes = 0;
            // Backslashes are counted and held back until the next character shows whether they
            // need escaping. For example, a\"b becomes "a\\\"b" once the quotes are added: the
            // single backslash before the quote turns into three, and the quote itself is escaped.
            foreach (char c in text)
            {
                if (c == '\\')
                {
                    backslashes++;
                    continue;
                }
                if (c == '"')
                {
                    quoted.Append('\\', backslashes * 2 + 1);
                }
                else
                {
                    // Backslashes that are not followed by a quote are copied as they are.
                    quoted.Append('\\', backslashes);
                }
                backslashes = 0;
                quoted.Append(c);
            }
            // Trailing backslashes are doubled so they do not escape the closing quote; for
            // example, my dir\ becomes "my dir\\".
            quoted.Append('\\', backslashes * 2).Append('"');
            return quoted.ToString();
        }
    }
}
