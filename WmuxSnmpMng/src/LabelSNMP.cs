/*
 * Wraps a Windows Forms label as an ISNMPControl that holds one SNMP variable: its name, value,
 * OID, type, index and community, plus a location and a dirty flag. Every interface member is
 * implemented explicitly and forwards to a public method of the same name, so both call routes
 * share one set of fields. The Index argument is ignored throughout, and the parameterless
 * overloads pass -1 only to fill it. Storing a value also updates the label's displayed text.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    public class LabelSNMP : Label, ISNMPControl
    {
        /// <summary>
        /// Only the IsDirty property reads or writes this flag. Setting the value or text does not
        /// mark the control dirty, so callers must set and clear it themselves.
        /// </summary>
        private bool m_bIsDirty = false;
        private string m_VariableName = "";
        /// <summary>
        /// Starts as null, unlike the name and OID which start as empty strings, so get_VarValue
        /// returns null until set_VarValue runs.
        /// </summary>
        private string m_VariableValue;
        private string m_VariableOID = "";
        private GlobalConsts.VariableTypeConstants m_VariableType;
        /// <summary>
        /// Kept as an integer although it is exposed as a string through get_VarIndex and
        /// set_VarIndex. It starts at 0, so get_VarIndex returns "0" before any set.
        /// </summary>
        private int m_VariableIndex;
        /// <summary>
        /// Location and community both start as comUNDEFINED until a caller assigns them.
        /// </summary>
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.comUNDEFINED;
        private GlobalConsts.eCommunityType m_VariableCommunity = GlobalConsts.eCommunityType.comUNDEFINED;
        /// <summary>
        /// As with every indexed accessor in this class, Index is ignored: the label holds a single
        /// community, so any index reads the same field.
        /// </summary>
        [Description("Community"), Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(System.Int32 Index)
        {
            return m_VariableCommunity;
        }
        /// <summary>
        /// Explicit interface members such as this one only forward to the public method, so code
        /// holding an ISNMPControl and code holding a LabelSNMP read and write the same fields.
        /// </summary>
        [Description("Community"), Category("SNMP")]
        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity(System.Int32 Index)
        {
            return get_VarCommunity(Index);
        }
        public void set_VarCommunity(System.Int32 Index, WmuxCommonCS.GlobalConsts.eCommunityType Value)
        {
            m_VariableCommunity = Value;
        }
        void ISNMPControl.set_VarCommunity(System.Int32 Index, GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(Index, Value);
        }
        public GlobalConsts.eCommunityType get_VarCommunity()
        {
            // The -1 only satisfies the indexed overload's signature. Since the index is ignored,
            // this returns the same field as any other index would.
            return get_VarCommunity(- 1);
        }
        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity()
        {
            return get_VarCommunity();
        }
        public void set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(- 1, Value);
        }
        void ISNMPControl.set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(Value);
        }
        /// <summary>
        /// A single location value for the control, kept apart from the community; the class only
        /// stores it and never acts on it.
        /// </summary>
        [Description("Location"), Category("Action")]
        public GlobalConsts.eCommunityType Locate
        {
            get
            {
                return m_Location;
            }
            set
            {
                m_Location = value;
            }
        }
        [Description("Location"), Category("Action")]
        GlobalConsts.eCommunityType ISNMPControl.Locate
        {
            get
            {
                return Locate;
            }
            set
            {
                Locate = value;
            }
        }
        [Description("Variable.Name"), Category("SNMP")]
        public string get_VarName(int Index)
        {
            return m_VariableName;
        }
        [Description("Variable.Name"), Category("SNMP")]
        string ISNMPControl.get_VarName(int Index)
        {
            return get_VarName(Index);
        }
        public void set_VarName(int Index, string Value)
        {
            m_VariableName = Value;
        }
        void ISNMPControl.set_VarName(int Index, string Value)
        {
            set_VarName(Index, Value);
        }
        public string get_VarName()
        {
            return get_VarName(- 1);
        }
        string ISNMPControl.get_VarName()
        {
            return get_VarName();
        }
        public void set_VarName(string Value)
        {
            set_VarName(- 1, Value);
        }
        void ISNMPControl.set_VarName(string Value)
        {
            set_VarName(Value);
        }
        [Description("Variable.Value"), Category("SNMP")]
        public string get_VarValue(int Index)
        {
            return m_VariableValue;
        }
        [Description("Variable.Value"), Category("SNMP")]
        string ISNMPControl.get_VarValue(int Index)
        {
            return get_VarValue(Index);
        }
        /// <summary>
        /// Writes the field and then the inherited Text, so the label shows the new value at once.
        /// Setting Text directly does not update the stored value, so get_VarValue would then
        /// return the older value.
        /// </summary>
        public void set_VarValue(int Index, string Value)
        {
            m_VariableValue = Value;
            this.Text = Value;
        }
        void ISNMPControl.set_VarValue(int Index, string Value)
        {
            set_VarValue(Index, Value);
        }
        public string get_VarValue()
        {
            return get_VarValue(- 1);
        }
        string ISNMPControl.get_VarValue()
        {
            return get_VarValue();
        }
        public void set_VarValue(string Value)
        {
            set_VarValue(- 1, Value);
        }
        void ISNMPControl.set_VarValue(string Value)
        {
            set_VarValue(Value);
        }
        [Description("Variable.OID"), Category("SNMP")]
        public string get_VarOID(int Index)
        {
            return m_VariableOID;
        }
        [Description("Variable.OID"), Category("SNMP")]
        string ISNMPControl.get_VarOID(int Index)
        {
            return get_VarOID(Index);
        }
        public void set_VarOID(int Index, string Value)
        {
            m_VariableOID = Value;
        }
        void ISNMPControl.set_VarOID(int Index, string Value)
        {
            set_VarOID(Index, Value);
        }
        public string get_VarOID()
        {
            return get_VarOID(- 1);
        }
        string ISNMPControl.get_VarOID()
        {
            return get_VarOID();
        }
        public void set_VarOID(string Value)
        {
            set_VarOID(- 1, Value);
        }
        void ISNMPControl.set_VarOID(string Value)
        {
            set_VarOID(Value);
        }
        [Description("Variable.Type"), Category("SNMP")]
        public GlobalConsts.VariableTypeConstants get_VarType(int Index)
        {
            return m_VariableType;
        }
        [Description("Variable.Type"), Category("SNMP")]
        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType(int Index)
        {
            return get_VarType(Index);
        }
        public void set_VarType(int Index, GlobalConsts.VariableTypeConstants Value)
        {
            m_VariableType = Value;
        }
        void ISNMPControl.set_VarType(int Index, GlobalConsts.VariableTypeConstants Value)
        {
            set_VarType(Index, Value);
        }
        public GlobalConsts.VariableTypeConstants get_VarType()
        {
            return get_VarType(- 1);
        }
        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType()
        {
            return get_VarType();
        }
        public void set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            set_VarType(- 1, Value);
        }
        void ISNMPControl.set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            set_VarType(Value);
        }
        /// <summary>
        /// Formats the stored integer with Convert.ToString, so an index of 12 comes back as "12".
        /// </summary>
        [Description("Index"), Category("SNMP")]
        public string get_VarIndex(int Index)
        {
            return Convert.ToString(m_VariableIndex);
        }
        [Description("Index"), Category("SNMP")]
        string ISNMPControl.get_VarIndex(int Index)
        {
            return get_VarIndex(Index);
        }
        /// <summary>
        /// Parses with Convert.ToInt32: a null string stores 0, text that is not an integer throws
        /// FormatException, and a number outside the Int32 range throws OverflowException, leaving
        /// the previous index in place.
        /// </summary>
        public void set_VarIndex(int Index, string Value)
        {
            m_VariableIndex = System.Convert.ToInt32(Value);
        }
        void ISNMPControl.set_VarIndex(int Index, string Value)
        {
            set_VarIndex(Index, Value);
        }
        public string get_VarIndex()
        {
            return get_VarIndex(- 1);
        }
        string ISNMPControl.get_VarIndex()
        {
            return get_VarIndex();
        }
        public void set_VarIndex(string Value)
        {
            set_VarIndex(- 1, Value);
        }
        void ISNMPControl.set_VarIndex(string Value)
        {
            set_VarIndex(Value);
        }
        [Description("Is Dirty"), Category("Action")]
        public bool IsDirty
        {
            get
            {
                return m_bIsDirty;
            }
            set
            {
                m_bIsDirty = value;
            }
        }
        [Description("Is Dirty"), Category("Action")]
        bool ISNMPControl.IsDirty
        {
            get
            {
                return IsDirty;
            }
            set
            {
                IsDirty = value;
            }
        }
        /// <summary>
        /// Reports the runtime type's full name, namespace included, so a subclass reports its own
        /// name rather than LabelSNMP; the index is not used.
        /// </summary>
        public string get_Type(int Index)
        {
            return this.GetType().ToString();
        }
        string ISNMPControl.get_Type(int Index)
        {
            return get_Type(Index);
        }
        public string get_Type()
        {
            return get_Type(- 1);
        }
        string ISNMPControl.get_Type()
        {
            return get_Type();
        }
    }
}
