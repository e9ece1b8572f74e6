// Where the telnet relay (Program.cs) connects and how it logs in: App.config (unitHost,
// unitPort, unitUser, unitPassword), each overridden by the command line in that order:
// TelnetRelay.exe [host] [port] [user] [password]
using System.Configuration;

namespace WmuxDALCommon.Common
{
    internal static class RelaySettings
    {
        private static string[] _args = new string[0];

        public static void Load(string[] args)
        {
            _args = args ?? new string[0];
        }

        public static string Host { get { return Get(0, "unitHost"); } }

        public static int Port { get { return int.Parse(Get(1, "unitPort")); } }

        public static string User { get { return Get(2, "unitUser"); } }

        public static string Password { get { return Get(3, "unitPassword"); } }

        private static string Get(int position, string key)
        {
            if (_args.Length > position && _args[position].Length > 0)
                return _args[position];
            string value = ConfigurationManager.AppSettings[key];
            if (value == null)
                throw new ConfigurationErrorsException("Setting " + key + " is missing (App.config or argument " + (position + 1) + ")");
            return value;
        }
    }
}
