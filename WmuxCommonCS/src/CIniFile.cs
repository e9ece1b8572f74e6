// Missing piece of the project, written from its caller (CRadView): reads one value of an ini
// file, as GetPrivateProfileString does, in managed code.
using System;
using System.IO;

namespace WmuxCommonCS
{
    public class CIniFile
    {
        /// <summary>
        /// Returns the value of key in [section] of the file at path (names compared without case),
        /// or defaultValue when the file, the section or the key is missing.
        /// </summary>
        public string ProfileGetItem(string section, string key, string defaultValue, string path)
        {
            if (string.IsNullOrEmpty(path) || !File.Exists(path))
            {
                return defaultValue;
            }
            bool inSection = false;
            foreach (string rawLine in File.ReadAllLines(path))
            {
                string line = rawLine.Trim();
                if (line.StartsWith("[") && line.EndsWith("]"))
                {
                    inSection = string.Equals(line.Substring(1, line.Length - 2).Trim(), section, StringComparison.OrdinalIgnoreCase);
                    continue;
                }
                int eq = line.IndexOf('=');
                if (inSection && eq > 0 && string.Equals(line.Substring(0, eq).Trim(), key, StringComparison.OrdinalIgnoreCase))
                {
                    return line.Substring(eq + 1).Trim().Trim('"');
                }
            }
            return defaultValue;
        }
    }
}
