// Stand-in for Dart.Snmp (see Dart.Snmp.csproj): the compiled-MIB containers that 012's Mib.Import fills
// and MIBServices reads (nodes by name and by OID, traps by name).
using System.Collections.Generic;

namespace Dart.Snmp
{
    /// <summary>A MIB object: name, object identifier and syntax (empty for a tree node).</summary>
    public class MibNode
    {
        public MibNode(string name, string oid, string syntax)
        {
            Name = name;
            Oid = oid;
            Syntax = syntax ?? string.Empty;
        }

        public string Name { get; private set; }

        public string Oid { get; private set; }

        public string Syntax { get; private set; }

        public override string ToString() { return Name + " " + Oid; }
    }

    /// <summary>A notification of the MIB: its name, enterprise and specific-trap number.</summary>
    public class MibTrap
    {
        public MibTrap(string name, string enterprise, int specificTrap)
        {
            Name = name;
            Enterprise = enterprise;
            SpecificTrap = specificTrap;
        }

        public string Name { get; private set; }

        public string Enterprise { get; private set; }

        public int SpecificTrap { get; private set; }
    }

    /// <summary>The nodes of a compiled MIB, in the order added, with lookups by OID and traps by name.</summary>
    public class MibNodes
    {
        private readonly List<MibNode> _nodes = new List<MibNode>();

        public MibNodes()
        {
            MibNodesByOid = new Dictionary<string, MibNode>();
            Traps = new Dictionary<string, MibTrap>();
        }

        public int Count { get { return _nodes.Count; } }

        public IEnumerable<MibNode> Values { get { return _nodes; } }

        /// <summary>The first node added for each OID.</summary>
        public Dictionary<string, MibNode> MibNodesByOid { get; private set; }

        /// <summary>Trap name to trap.</summary>
        public Dictionary<string, MibTrap> Traps { get; private set; }

        public void Add(MibNode node)
        {
            _nodes.Add(node);
            if (!MibNodesByOid.ContainsKey(node.Oid)) MibNodesByOid.Add(node.Oid, node);
        }

        /// <summary>The node an instance id (node OID plus index) belongs to: the longest known prefix, or null.</summary>
        public MibNode GetByIid(string iid)
        {
            var oid = iid;
            while (!string.IsNullOrEmpty(oid))
            {
                MibNode node;
                if (MibNodesByOid.TryGetValue(oid, out node)) return node;
                var dot = oid.LastIndexOf('.');
                if (dot < 0) break;
                oid = oid.Substring(0, dot);
            }
            return null;
        }

        public void Clear()
        {
            _nodes.Clear();
            MibNodesByOid.Clear();
            Traps.Clear();
        }
    }
}
