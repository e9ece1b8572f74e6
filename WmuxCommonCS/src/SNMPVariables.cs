/*
 * Wraps a private List of SNMPVariable with add, clear, count, indexed access and enumeration.
 * GetEnumerator returns the list's own enumerator, which is enough for foreach even though the
 * class implements no interface. Clone gives a new list holding the same elements, so later adds
 * or clears on one do not affect the other.
 */
using System.Collections.Generic;

namespace WmuxCommonCS
{
	/// <summary>
	/// Collection of SNMP variables, accessible by iteration or by index
	/// </summary>
	public class SNMPVariables 
	{
		private List<SNMPVariable> m_SNMPVariables;
		    
		public SNMPVariables()
		{
			m_SNMPVariables = new List<SNMPVariable>();
		}

		public void Add(SNMPVariable p_snmpVariable)
		{
			m_SNMPVariables.Add(p_snmpVariable);
		}

		public void Clear()
		{
			m_SNMPVariables.Clear();
		}

		public int Count
		{
			get
			{
				return m_SNMPVariables.Count;
			}
		}

		public List<SNMPVariable>.Enumerator GetEnumerator()
		{
			return m_SNMPVariables.GetEnumerator();
	
		}

		public SNMPVariable this[int index]
		{
			// Out-of-range indexes throw the list's ArgumentOutOfRangeException.
			get { return m_SNMPVariables[index]; }
			set { m_SNMPVariables[index] = value; }
		}

		public SNMPVariables Clone()
		{
			SNMPVariables clone = new SNMPVariables();
			foreach (SNMPVariable snmpVariable in m_SNMPVariables)
			{
				clone.Add(snmpVariable);
			}
			return clone;
		}
	}
}
