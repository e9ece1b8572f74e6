// Stand-in for a radio unit's SNMP agent (the device that 012's adapter, 019/009 data layers and the
// forms read and set). It answers SNMP v1, v2c and v3 on 127.0.0.1 from a table of values it keeps,
// seeded from the compiled MIB file; a set changes what later gets read; it sends a trap when asked.
//
// Start: mono SnmpUnit.exe <port> <mib file> [options]      (port 0 picks a free one; it prints the port)
//   --community NAME         read community (default public); NAME-remote is accepted too (the far end; NAME-remote<session> an HSU behind a base unit)
//   --write-community NAME   read-write community (default private); likewise NAME-remote
//   --user NAME:PASSWORD[:md5|sha[:des|aes|aes192|none]]  a v3 user (one password for authentication
//                            and privacy, as the manager sends them; default md5, des); repeatable
//   --set NAME[.INDEX]=VALUE a starting value (INDEX defaults to 0); repeatable
//   --product NAME           the product node whose OID sysObjectID holds (default oduIntegratedAntenna)
//   --rows N                 rows that each table starts with (default 2)
//   --trap-community NAME    community of the traps it sends (default public)
//   --verbose                print each request
// Commands on standard input, one a line:
//   get NAME[.INDEX]            set NAME[.INDEX] VALUE
//   trap NAME HOST:PORT [v1|v2c] [SEVERITY [TEXT...]]      (the trap named in the MIB file, default v1)
//   quit
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using System.Threading;

namespace SnmpUnit
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            UnitOptions options;
            try
            {
                options = UnitOptions.Parse(args);
            }
            catch (Exception e)
            {
                Console.Error.WriteLine(e.Message);
                Console.Error.WriteLine("Usage: SnmpUnit.exe <port> <mib file> [--community NAME] [--write-community NAME] [--user NAME:PASSWORD[:md5|sha[:des|aes|aes192|none]]] [--set NAME[.INDEX]=VALUE] [--product NAME] [--rows N] [--trap-community NAME] [--verbose]");
                return 2;
            }
            using (var unit = new UnitAgent(options))
            {
                unit.Start();
                Console.WriteLine("SnmpUnit listening on 127.0.0.1:" + unit.Port);
                string line;
                while ((line = Console.ReadLine()) != null)
                {
                    if (line.Trim() == "quit") return 0;
                    try
                    {
                        var answer = unit.Command(line);
                        if (answer != null) Console.WriteLine(answer);
                    }
                    catch (Exception e)
                    {
                        Console.WriteLine("error: " + e.Message);
                    }
                }
                // No (more) standard input, e.g. started in the background: keep answering.
                Thread.Sleep(Timeout.Infinite);
            }
            return 0;
        }
    }

    public class UnitOptions
    {
        public UnitOptions()
        {
            ReadCommunity = "public";
            WriteCommunity = "private";
            TrapCommunity = "public";
            Product = "oduIntegratedAntenna";
            Rows = 2;
            Users = new List<string>();
            Sets = new List<string>();
        }

        public int Port { get; set; }
        public string MibFile { get; set; }
        public string ReadCommunity { get; set; }
        public string WriteCommunity { get; set; }
        public string TrapCommunity { get; set; }
        public string Product { get; set; }
        public int Rows { get; set; }
        /// <summary>NAME:PASSWORD[:md5|sha[:des|aes|aes192|none]]</summary>
        public List<string> Users { get; private set; }
        /// <summary>NAME[.INDEX]=VALUE</summary>
        public List<string> Sets { get; private set; }
        public bool Verbose { get; set; }
        /// <summary>The far end (NAME-remote) answers the other master/slave role than the table's (a link's two ends).</summary>
        public bool FarEndOtherRole { get; set; }

        public static UnitOptions Parse(string[] args)
        {
            if (args.Length < 2) throw new ArgumentException("Port and MIB file are needed.");
            var options = new UnitOptions { Port = int.Parse(args[0], CultureInfo.InvariantCulture), MibFile = args[1] };
            for (var i = 2; i < args.Length; i++)
            {
                Func<string> next = () =>
                {
                    if (i + 1 >= args.Length) throw new ArgumentException(args[i] + " needs a value.");
                    return args[++i];
                };
                switch (args[i])
                {
                    case "--community": options.ReadCommunity = next(); break;
                    case "--write-community": options.WriteCommunity = next(); break;
                    case "--trap-community": options.TrapCommunity = next(); break;
                    case "--user": options.Users.Add(next()); break;
                    case "--set": options.Sets.Add(next()); break;
                    case "--product": options.Product = next(); break;
                    case "--rows": options.Rows = int.Parse(next(), CultureInfo.InvariantCulture); break;
                    case "--verbose": options.Verbose = true; break;
                    default: throw new ArgumentException("Unknown option " + args[i] + ".");
                }
            }
            return options;
        }
    }
}
