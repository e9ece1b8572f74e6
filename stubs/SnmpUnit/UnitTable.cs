// Stand-in for a radio unit's SNMP agent (see Program.cs): the MIB it knows (read from the compiled MIB
// file) and the table of values it keeps, ordered by object identifier for get-next.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using Dart.Snmp.SimpleType;

namespace SnmpUnit
{
    public class UnitNode
    {
        public string Name;
        public string Oid;
        public string Syntax;
        /// <summary>The node whose value this one shares (the file's fifth field), or null.</summary>
        public UnitNode SameAs;
        public bool IsColumn;
        public bool IsLeaf { get { return Syntax.Length > 0; } }
    }

    public class UnitTrap
    {
        public string Name;
        public string Enterprise;
        public int SpecificTrap;
    }

    /// <summary>A value; nodes that share a value share the cell.</summary>
    public class Cell
    {
        public SnmpValue Value;
    }

    /// <summary>Dotted object identifiers in MIB order.</summary>
    public class OidComparer : IComparer<string>
    {
        public static readonly OidComparer Instance = new OidComparer();

        public int Compare(string a, string b)
        {
            var x = a.Split('.');
            var y = b.Split('.');
            for (var i = 0; i < Math.Min(x.Length, y.Length); i++)
            {
                var c = uint.Parse(x[i], CultureInfo.InvariantCulture).CompareTo(uint.Parse(y[i], CultureInfo.InvariantCulture));
                if (c != 0) return c;
            }
            return x.Length.CompareTo(y.Length);
        }
    }

    public class UnitTable
    {
        private readonly Dictionary<string, UnitNode> _byOid = new Dictionary<string, UnitNode>();
        private readonly Dictionary<string, UnitNode> _byName = new Dictionary<string, UnitNode>();
        private readonly Dictionary<UnitNode, List<UnitNode>> _sharers = new Dictionary<UnitNode, List<UnitNode>>();
        private readonly SortedList<string, Cell> _values = new SortedList<string, Cell>(OidComparer.Instance);
        private readonly object _lock = new object();

        public UnitTable(string mibFile)
        {
            Traps = new Dictionary<string, UnitTrap>();
            var sameAs = new List<KeyValuePair<UnitNode, string>>();
            foreach (var line in File.ReadLines(mibFile))
            {
                if (line.Length == 0 || line[0] == '#') continue;
                var f = line.Split('\t');
                if (f[0] == "node" && f.Length >= 3)
                {
                    var node = new UnitNode { Name = f[1], Oid = f[2], Syntax = f.Length > 3 ? f[3] : string.Empty };
                    if (!_byOid.ContainsKey(node.Oid)) _byOid.Add(node.Oid, node);
                    if (!_byName.ContainsKey(node.Name)) _byName.Add(node.Name, node);
                    if (f.Length > 4 && f[4].Length > 0) sameAs.Add(new KeyValuePair<UnitNode, string>(node, f[4]));
                }
                else if (f[0] == "trap" && f.Length >= 4)
                {
                    Traps[f[1]] = new UnitTrap { Name = f[1], Enterprise = f[2], SpecificTrap = int.Parse(f[3], CultureInfo.InvariantCulture) };
                }
            }
            foreach (var node in _byOid.Values)
            {
                UnitNode parent;
                var dot = node.Oid.LastIndexOf('.');
                node.IsColumn = dot > 0 && _byOid.TryGetValue(node.Oid.Substring(0, dot), out parent) && !parent.IsLeaf && parent.Name.EndsWith("Entry", StringComparison.Ordinal);
            }
            foreach (var pair in sameAs)
            {
                UnitNode target;
                if (!_byName.TryGetValue(pair.Value, out target) || !target.IsLeaf || !pair.Key.IsLeaf) continue;
                pair.Key.SameAs = target;
                List<UnitNode> list;
                if (!_sharers.TryGetValue(target, out list)) _sharers[target] = list = new List<UnitNode>();
                list.Add(pair.Key);
            }
        }

        public Dictionary<string, UnitTrap> Traps { get; private set; }

        public IEnumerable<UnitNode> Nodes { get { return _byOid.Values; } }

        public UnitNode FindNode(string name)
        {
            UnitNode node;
            return _byName.TryGetValue(name, out node) ? node : null;
        }

        /// <summary>The leaf object an instance id belongs to, and the instance suffix ("0", "3", "1.2").</summary>
        public UnitNode FindObject(string instanceOid, out string suffix)
        {
            var oid = instanceOid;
            suffix = null;
            while (true)
            {
                var dot = oid.LastIndexOf('.');
                if (dot < 0) return null;
                oid = oid.Substring(0, dot);
                UnitNode node;
                if (_byOid.TryGetValue(oid, out node))
                {
                    if (!node.IsLeaf) return null;
                    suffix = instanceOid.Substring(oid.Length + 1);
                    return node;
                }
            }
        }

        /// <summary>The instance's cell; created with the syntax's default when missing (together with
        /// the instances of the nodes sharing its value).</summary>
        public Cell GetOrCreate(UnitNode node, string suffix)
        {
            var owner = node.SameAs ?? node;
            lock (_lock)
            {
                Cell cell;
                if (_values.TryGetValue(owner.Oid + "." + suffix, out cell)) return cell;
                cell = new Cell { Value = DefaultValue(owner, suffix) };
                _values[owner.Oid + "." + suffix] = cell;
                List<UnitNode> sharers;
                if (_sharers.TryGetValue(owner, out sharers))
                {
                    foreach (var sharer in sharers) _values[sharer.Oid + "." + suffix] = cell;
                }
                return cell;
            }
        }

        public bool TryGet(string instanceOid, out Cell cell)
        {
            lock (_lock) return _values.TryGetValue(instanceOid, out cell);
        }

        /// <summary>The first instance after <paramref name="oid"/> in MIB order, or null.</summary>
        public string Next(string oid)
        {
            // Instances that earlier gets created through UnitAgent.Read also appear here. So what
            // a get-next walk returns depends on what was read before, whereas a get on a real
            // agent never adds an instance.
            lock (_lock)
            {
                var keys = _values.Keys;
                int low = 0, high = keys.Count;
                while (low < high)
                {
                    var middle = (low + high) / 2;
                    if (OidComparer.Instance.Compare(keys[middle], oid) <= 0) low = middle + 1;
                    else high = middle;
                }
                return low < keys.Count ? keys[low] : null;
            }
        }

        /// <summary>Scalars get instance 0, table columns the rows 1..rows (an index column holds its row);
        /// a node sharing another's value gets that node's instances.</summary>
        public void Seed(int rows)
        {
            foreach (var node in _byOid.Values.Where(n => n.IsLeaf && n.SameAs == null).ToList())
            {
                if (node.IsColumn)
                {
                    for (var row = 1; row <= rows; row++) GetOrCreate(node, row.ToString(CultureInfo.InvariantCulture));
                }
                else
                {
                    GetOrCreate(node, "0");
                }
            }
        }

        private static SnmpValue DefaultValue(UnitNode node, string suffix)
        {
            var syntax = node.Syntax;
            if (syntax.StartsWith("Integer", StringComparison.Ordinal))
            {
                int row;
                if (node.IsColumn && (node.Name.EndsWith("Index", StringComparison.Ordinal) || node.Name.EndsWith("Idx", StringComparison.Ordinal))
                    && int.TryParse(suffix, NumberStyles.None, CultureInfo.InvariantCulture, out row))
                {
                    return new Integer(row);
                }
                int min, max;
                // An unset value reads as 0 clamped into the declared range. For "Integer (1..4)",
                // Math.Min(4, 0) gives 0 and Math.Max(1, 0) gives 1, so it reads 1.
                return new Integer(Range(syntax, out min, out max) ? Math.Max(min, Math.Min(max, 0)) : 0);
            }
            // An opaque record is answered as Opaque (of no bytes) and an unset IPv6 address as "::", as a unit answers them.
            if (syntax == "Opaque") return new Opaque(new byte[0]);
            if (node.Name.EndsWith("IPv6Address", StringComparison.Ordinal) || node.Name.EndsWith("IPv6DefaultGateWay", StringComparison.Ordinal)) return new OctetString("::");
            return Parse(node, syntax == "ObjectIdentifier" ? "0.0" : syntax == "IpAddress" ? "0.0.0.0" : syntax.Contains("String") ? string.Empty : "0");
        }

        /// <summary>"Integer (min..max)" gives its bounds.</summary>
        public static bool Range(string syntax, out int min, out int max)
        {
            min = max = 0;
            var open = syntax.IndexOf('(');
            var dots = syntax.IndexOf("..", StringComparison.Ordinal);
            var close = syntax.IndexOf(')');
            if (open < 0 || dots < open || close < dots) return false;
            return int.TryParse(syntax.Substring(open + 1, dots - open - 1).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out min)
                && int.TryParse(syntax.Substring(dots + 2, close - dots - 2).Trim(), NumberStyles.Integer, CultureInfo.InvariantCulture, out max);
        }

        /// <summary>A value of the node's syntax from text ("0x..." gives the bytes of an octet string).</summary>
        public static SnmpValue Parse(UnitNode node, string text)
        {
            var syntax = node.Syntax;
            // An integer node set to text (the IDU product type that 019's 2000-series IDU reads as
            // "IDU_<type>_<trunks>") is answered as an octet string.
            int number;
            if (syntax.StartsWith("Integer", StringComparison.Ordinal)) return int.TryParse(text, NumberStyles.Integer, CultureInfo.InvariantCulture, out number) ? (SnmpValue)new Integer(text) : new OctetString(text);
            if (syntax == "IpAddress") return new IpAddress(text);
            if (syntax == "Counter") return new Counter32(uint.Parse(text, CultureInfo.InvariantCulture));
            if (syntax == "Gauge") return new Gauge(text);
            if (syntax == "TimeTicks") return new TimeTicks(uint.Parse(text, CultureInfo.InvariantCulture));
            if (syntax == "ObjectIdentifier") return new ObjectIdentifier(text);
            if (text.StartsWith("0x", StringComparison.Ordinal) && text.Length % 2 == 0)
            {
                var bytes = new byte[(text.Length - 2) / 2];
                for (var i = 0; i < bytes.Length; i++) bytes[i] = byte.Parse(text.Substring(2 + 2 * i, 2), NumberStyles.HexNumber, CultureInfo.InvariantCulture);
                return syntax == "Opaque" ? (SnmpValue)new Opaque(bytes) : new OctetString(bytes);
            }
            return new OctetString(text);
        }
    }
}
