// Stand-in for a radio unit's SNMP agent (see Program.cs): answers get, get-next and set from the
// UnitTable, checks communities (v1, v2c) and users (v3), and sends the MIB's traps when asked.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Globalization;
using System.Linq;
using System.Net;
using Dart.Snmp;
using Dart.Snmp.SimpleType;

namespace SnmpUnit
{
    public class UnitAgent : IDisposable
    {
        private const string SysUpTime = "1.3.6.1.2.1.1.3.0";
        private const string SysDescr = "1.3.6.1.2.1.1.1";
        private const string SysObjectId = "1.3.6.1.2.1.1.2";
        private readonly UnitOptions _options;
        private readonly UnitTable _table;
        private readonly Agent _agent = new Agent();
        private readonly Stopwatch _upTime = Stopwatch.StartNew();
        // Where the far end of the link (community NAME-remote) reads otherwise than the unit itself (and keeps its own sets).
        private readonly Dictionary<Cell, SnmpValue> _remote = new Dictionary<Cell, SnmpValue>();
        // Objects whose sets the unit refuses (a unit that does not take the value), by OID.
        private readonly HashSet<string> _refused = new HashSet<string>();

        public UnitAgent(UnitOptions options)
        {
            _options = options;
            _table = new UnitTable(options.MibFile);
            _table.Seed(options.Rows);
            var product = _table.FindNode(options.Product);
            if (product == null) throw new ArgumentException("No product node " + options.Product + " in the MIB file.");
            Set("sysObjectID", product.Oid);
            Set("sysDescr", "SNMP unit stand-in (" + options.Product + ")");
            foreach (var item in options.Sets)
            {
                var equals = item.IndexOf('=');
                if (equals < 0) throw new ArgumentException("--set " + item + ": NAME[.INDEX]=VALUE expected.");
                Set(item.Substring(0, equals), item.Substring(equals + 1));
            }
            // A v3 engine id of the unit's enterprise (RFC 3411: 4458, octets format, eight random bytes).
            var id = _agent.AuthoritativeEngine.Id;
            id[1] = 0x00; id[2] = 0x11; id[3] = 0x6A;
            foreach (var user in options.Users) AddUser(user);
        }

        public int Port { get; private set; }

        public UnitTable Table { get { return _table; } }

        public void Start()
        {
            _agent.Start(OnRequest, new System.Net.IPEndPoint(IPAddress.Loopback, _options.Port), false);
            Port = ((System.Net.IPEndPoint)_agent.Socket.LocalEndPoint).Port;
        }

        private void AddUser(string spec)
        {
            var f = spec.Split(':');
            if (f.Length < 2) throw new ArgumentException("--user " + spec + ": NAME:PASSWORD[:md5|sha[:des|aes|aes192|none]] expected.");
            var auth = f.Length > 2 && f[2].ToLowerInvariant().StartsWith("sha") ? AuthenticationProtocol.SHA1 : AuthenticationProtocol.MD5;
            var privacy = PrivacyProtocol.DES;
            if (f.Length > 3)
            {
                switch (f[3].ToLowerInvariant())
                {
                    case "aes": case "aes128": privacy = PrivacyProtocol.AES128; break;
                    case "aes192": privacy = PrivacyProtocol.Aes192; break;
                    case "none": privacy = PrivacyProtocol.None; break;
                }
            }
            _agent.AuthoritativeEngine.Users[f[0]] = new Passwords(f[1], auth, privacy == PrivacyProtocol.None ? null : f[1], privacy);
        }

        // ---- the table by name, for the command line and tests ----

        private Cell Instance(string nameIndex, out UnitNode node)
        {
            node = _table.FindNode(nameIndex);
            var suffix = "0";
            if (node == null)
            {
                var dot = nameIndex.IndexOf('.');
                if (dot > 0)
                {
                    node = _table.FindNode(nameIndex.Substring(0, dot));
                    suffix = nameIndex.Substring(dot + 1);
                }
            }
            if (node == null || !node.IsLeaf) throw new ArgumentException("No object " + nameIndex + " in the MIB file.");
            return _table.GetOrCreate(node, suffix);
        }

        /// <summary>The value of NAME[.INDEX] as text.</summary>
        public string Get(string nameIndex)
        {
            UnitNode node;
            var cell = Instance(nameIndex, out node);
            return node.Oid == "1.3.6.1.2.1.1.3" ? UpTime().ToString() : cell.Value.ToString();
        }

        /// <summary>Sets NAME[.INDEX] from text, in the syntax of the node.</summary>
        public void Set(string nameIndex, string value)
        {
            UnitNode node;
            var cell = Instance(nameIndex, out node);
            cell.Value = UnitTable.Parse(node.SameAs ?? node, value);
        }

        /// <summary>Sets NAME[.INDEX] as the far end of the link reads it (e.g. the slave where the unit is master).</summary>
        public void SetRemote(string nameIndex, string value)
        {
            UnitNode node;
            var cell = Instance(nameIndex, out node);
            _remote[cell] = UnitTable.Parse(node.SameAs ?? node, value);
        }

        /// <summary>Makes the unit refuse sets of NAME (notWritable; noSuchName under v1), or take them again.</summary>
        public void Refuse(string name, bool refuse)
        {
            var node = _table.FindNode(name);
            if (node == null || !node.IsLeaf) throw new ArgumentException("No object " + name + " in the MIB file.");
            lock (_refused)
            {
                if (refuse) _refused.Add((node.SameAs ?? node).Oid);
                else _refused.Remove((node.SameAs ?? node).Oid);
            }
        }

        /// <summary>The value of NAME[.INDEX] as the far end reads it.</summary>
        public string GetRemote(string nameIndex)
        {
            UnitNode node;
            var cell = Instance(nameIndex, out node);
            SnmpValue far;
            return (_remote.TryGetValue(cell, out far) ? far : cell.Value).ToString();
        }

        public string Command(string line)
        {
            var words = line.Trim().Split((char[])null, StringSplitOptions.RemoveEmptyEntries);
            if (words.Length == 0) return null;
            switch (words[0])
            {
                case "get":
                    return Get(words[1]);
                case "set":
                    Set(words[1], string.Join(" ", words.Skip(2)));
                    return "ok";
                case "trap":
                    var version = words.Length > 3 ? words[3] : "v1";
                    int? severity = words.Length > 4 ? int.Parse(words[4], CultureInfo.InvariantCulture) : (int?)null;
                    SendTrap(words[1], words[2], version, severity, words.Length > 5 ? string.Join(" ", words.Skip(5)) : null);
                    return "sent";
                default:
                    return "commands: get NAME[.INDEX] | set NAME[.INDEX] VALUE | trap NAME HOST:PORT [v1|v2c] [SEVERITY [TEXT]] | quit";
            }
        }

        // ---- traps ----

        /// <summary>
        /// Sends the MIB's trap <paramref name="name"/> to host:port: enterprise and specific-trap id from
        /// the MIB, then the family's GeneralTrapDescription and GeneralTrapSeverity values (set first
        /// from <paramref name="text"/> (default: the trap's name) and <paramref name="severity"/>).
        /// </summary>
        public void SendTrap(string name, string hostPort, string version, int? severity, string text)
        {
            UnitTrap trap;
            if (!_table.Traps.TryGetValue(name, out trap)) throw new ArgumentException("No trap " + name + " in the MIB file.");
            var colon = hostPort.LastIndexOf(':');
            var target = new System.Net.IPEndPoint(IPAddress.Parse(hostPort.Substring(0, colon)), int.Parse(hostPort.Substring(colon + 1), CultureInfo.InvariantCulture));
            var message = new TrapMessage(6, trap.SpecificTrap, trap.Enterprise)
            {
                Version = version == "v2c" || version == "v2" ? SnmpVersion.Two : SnmpVersion.One,
                Community = _options.TrapCommunity,
                AgentAddress = "127.0.0.1",
                TimeStamp = UpTime().Value
            };
            var description = _table.Nodes.FirstOrDefault(n => n.IsLeaf && n.Name.EndsWith("GeneralTrapDescription", StringComparison.Ordinal) && n.Oid.StartsWith(trap.Enterprise + ".", StringComparison.Ordinal));
            var level = _table.Nodes.FirstOrDefault(n => n.IsLeaf && n.Name.EndsWith("GeneralTrapSeverity", StringComparison.Ordinal) && n.Oid.StartsWith(trap.Enterprise + ".", StringComparison.Ordinal));
            if (description != null)
            {
                var cell = _table.GetOrCreate(description, "0");
                cell.Value = new OctetString(text ?? name);
                message.Variables.Add(new Variable(description.Oid + ".0", cell.Value));
            }
            if (level != null)
            {
                var cell = _table.GetOrCreate(level, "0");
                if (severity.HasValue) cell.Value = new Integer(severity.Value);
                message.Variables.Add(new Variable(level.Oid + ".0", cell.Value));
            }
            _agent.Send(message, target);
        }

        private TimeTicks UpTime()
        {
            return new TimeTicks((uint)(_upTime.ElapsedMilliseconds / 10));
        }

        // ---- requests ----

        private bool Allowed(RequestMessage request, bool write)
        {
            if (request.Version == SnmpVersion.Three)
            {
                return !string.IsNullOrEmpty(request.Security.Username) && _agent.AuthoritativeEngine.Users.ContainsKey(request.Security.Username);
            }
            // NAME-remote is the far end; NAME-remote<session> an HSU that a base unit answers for.
            Func<string, bool> matches = c => request.Community == c || request.Community.StartsWith(c + "-remote");
            return matches(_options.WriteCommunity) || (!write && matches(_options.ReadCommunity));
        }

        private void OnRequest(Agent agent, RequestMessage request, object state)
        {
            var isSet = request is SetMessage;
            if (_options.Verbose)
            {
                Console.WriteLine("{0} from {1} ({2}): {3}", request.GetType().Name, request.Origin,
                    request.Version == SnmpVersion.Three ? "user " + request.Security.Username : "community " + request.Community,
                    string.Join(", ", request.Variables.Select(v => v.Id + (isSet ? "=" + v.Value : string.Empty))));
            }
            if (!Allowed(request, false)) return;   // wrong community or user: no answer, as agents do
            var response = new ResponseMessage(request);
            var v1 = request.Version == SnmpVersion.One;
            if (isSet && !Allowed(request, true))
            {
                Fail(response, request, v1 ? ErrorStatus.NoSuchName : ErrorStatus.NoAccess, 1);
            }
            else if (isSet)
            {
                DoSet(request, response, v1);
            }
            else
            {
                for (var i = 0; i < request.Variables.Count && response.ErrorStatus == ErrorStatus.NoError; i++)
                {
                    var id = request.Variables[i].Id;
                    var found = request is GetNextMessage ? NextInstance(id) : id;
                    var value = found == null ? null : Read(found, request is GetMessage, request.Community != null && request.Community.EndsWith("-remote", StringComparison.Ordinal));
                    if (value == null)
                    {
                        if (v1)
                        {
                            Fail(response, request, ErrorStatus.NoSuchName, i + 1);
                            break;
                        }
                        value = request is GetNextMessage ? Null.EndOfMibView() : Null.NoSuchInstance();
                        found = found ?? id;
                    }
                    response.Variables.Add(new Variable(found, value));
                }
            }
            try
            {
                agent.Send(response, request.Origin);
            }
            catch (Exception e)
            {
                Console.Error.WriteLine("Response to " + request.Origin + " failed: " + e.Message);
            }
        }

        private static void Fail(ResponseMessage response, RequestMessage request, ErrorStatus status, int index)
        {
            response.ErrorStatus = status;
            response.ErrorIndex = index;
            response.Variables.Clear();
            response.Variables.AddRange(request.Variables);
        }

        private string NextInstance(string oid)
        {
            try
            {
                return _table.Next(oid);
            }
            catch (FormatException)
            {
                return null;
            }
        }

        /// <summary>The value of an instance. A get of an instance of a known object that the table lacks
        /// (another row or index) reads the syntax's default, which the table keeps from then on.</summary>
        private SnmpValue Read(string instanceOid, bool create, bool remote)
        {
            if (instanceOid == SysUpTime) return UpTime();
            Cell cell;
            SnmpValue far;
            if (_table.TryGet(instanceOid, out cell)) return remote && _remote.TryGetValue(cell, out far) ? far : cell.Value;
            if (!create) return null;
            string suffix;
            var node = _table.FindObject(instanceOid, out suffix);
            return node == null ? null : _table.GetOrCreate(node, suffix).Value;
        }

        private void DoSet(RequestMessage request, ResponseMessage response, bool v1)
        {
            var cells = new List<Cell>();
            for (var i = 0; i < request.Variables.Count; i++)
            {
                var variable = request.Variables[i];
                string suffix;
                var node = _table.FindObject(variable.Id, out suffix);
                int min, max;
                bool refused;
                lock (_refused) refused = node != null && _refused.Contains((node.SameAs ?? node).Oid);
                if (node == null || variable.Id == SysUpTime || refused)
                {
                    Fail(response, request, v1 ? ErrorStatus.NoSuchName : ErrorStatus.NotWritable, i + 1);
                    return;
                }
                // The system group's description and object id are read-only (RFC 1213): the unit answers
                // readOnly under every version, which the manager takes as proof that the community or user
                // may write (019 ProjectDetector's write test, 008 upgrade devices).
                var target = (node.SameAs ?? node).Oid;
                if (target == SysDescr || target == SysObjectId)
                {
                    Fail(response, request, ErrorStatus.ReadOnly, i + 1);
                    return;
                }
                if (variable.Value == null || variable.Value is Null)
                {
                    Fail(response, request, v1 ? ErrorStatus.BadValue : ErrorStatus.WrongType, i + 1);
                    return;
                }
                var integer = variable.Value as Integer;
                // Only Integer values are checked here, against the syntax's range. A value of any
                // other non-null type is stored as sent, even when it does not match the object's
                // syntax. An SNMPv2 agent would answer wrongType for a value of the wrong type.
                if (integer != null && UnitTable.Range((node.SameAs ?? node).Syntax, out min, out max) && (integer.Value < min || integer.Value > max))
                {
                    Fail(response, request, v1 ? ErrorStatus.BadValue : ErrorStatus.WrongValue, i + 1);
                    return;
                }
                // A set to any instance of a known leaf is accepted, so a set to a row or index
                // the table lacks creates that instance on the spot. An SNMPv2 agent that cannot
                // create such an instance answers noCreation instead.
                cells.Add(_table.GetOrCreate(node, suffix));
            }
            var remote = request.Community != null && request.Community.EndsWith("-remote", StringComparison.Ordinal);
            for (var i = 0; i < cells.Count; i++)
            {
                // A far-end set goes to a separate value only where SetRemote gave one before.
                // Otherwise it changes the cell the unit itself reads, although a real far end is
                // a separate unit with its own values.
                if (remote && _remote.ContainsKey(cells[i])) _remote[cells[i]] = request.Variables[i].Value;
                else cells[i].Value = request.Variables[i].Value;
                response.Variables.Add(new Variable(request.Variables[i].Id, request.Variables[i].Value));
            }
        }

        public void Dispose()
        {
            _agent.Close();
        }
    }
}
