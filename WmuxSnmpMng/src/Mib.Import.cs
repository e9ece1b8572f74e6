// The compiled MIB's import, which MIBServices calls as Mib.Import(MibNodes) and which no copy of the code
// had: it reads Files/Mib.txt beside the program (node name, OID, syntax; trap name, enterprise,
// specific-trap id; format at the top of that file). GetByTrapName looks a trap up by its Mib.TrapName.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using Dart.Snmp;

namespace WmuxSnmpMng
{
    public partial class Mib
    {
        /// <summary>The data file, relative to the program's folder.</summary>
        public const string DataFile = "Files/Mib.txt";

        /// <summary>Adds the nodes and traps of the data file to <paramref name="nodes"/>; throws
        /// FileNotFoundException when the file is missing (MIBServices logs it).</summary>
        public static void Import(MibNodes nodes)
        {
            foreach (var line in File.ReadLines(FindDataFile()))
            {
                if (line.Length == 0 || line[0] == '#') continue;
                var fields = line.Split('\t');
                if (fields[0] == "node" && fields.Length >= 3)
                {
                    nodes.Add(new MibNode(fields[1], fields[2], fields.Length > 3 ? fields[3] : string.Empty));
                }
                else if (fields[0] == "trap" && fields.Length >= 4)
                {
                    nodes.Traps[fields[1]] = new MibTrap(fields[1], fields[2], int.Parse(fields[3], CultureInfo.InvariantCulture));
                }
            }
        }

        private static string FindDataFile()
        {
            foreach (var folder in new[] { AppDomain.CurrentDomain.BaseDirectory, Path.GetDirectoryName(typeof(Mib).Assembly.Location) })
            {
                if (string.IsNullOrEmpty(folder)) continue;
                var path = Path.Combine(folder, DataFile);
                if (File.Exists(path)) return path;
            }
            throw new FileNotFoundException("The compiled MIB file is missing.", DataFile);
        }
    }

    public static class MibTrapsExtensions
    {
        /// <summary>The trap of that name, or null.</summary>
        public static MibTrap GetByTrapName(this Dictionary<string, MibTrap> traps, Mib.TrapName name)
        {
            MibTrap trap;
            return traps.TryGetValue(name.ToString(), out trap) ? trap : null;
        }
    }
}
