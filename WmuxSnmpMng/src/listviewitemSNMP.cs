/*
 * Extends a ListViewItem into an ISNMPControl that holds several SNMP variables, one per slot, in
 * parallel arrays sized from the name list passed to the constructor. Slot i of the value array is
 * also shown in sub-item i, so the item's columns track the stored values. The longer constructor
 * chains to the shorter one and then adds a community for each slot. Accessors index the arrays
 * directly, apart from the OID pair, which range-checks. Interface members are explicit and
 * forward to the public ones. Location and the dirty flag are single values for the whole item.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.Windows.Forms;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    public class ListViewItemSNMP : ListViewItem, ISNMPControl
    {
        private bool m_bIsDirty = false;
        /// <summary>
        /// These arrays, together with the community array, are parallel: slot i of each describes
        /// the same variable, and their lengths are fixed by the constructor from the name list.
        /// </summary>
        private string[] m_VariableName;
        private string[] m_VariableValue;
        private string[] m_VariableOID;
        private GlobalConsts.VariableTypeConstants[] m_VariableType;
        private int[] m_VariableIndex;
        /// <summary>
        /// Allocated only by the longer constructor. An item built with the shorter one has no
        /// community array, so the community accessors depend on which constructor was used.
        /// </summary>
        private GlobalConsts.eCommunityType[] m_VariableCommunity;
        /// <summary>
        /// One location for the whole item, not one per slot; it starts as comUNDEFINED.
        /// </summary>
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.comUNDEFINED;
        /// <summary>
        /// Copies the names and indexes into each slot. OIDs and values start as null and types
        /// start at the enum's zero value until they are set through the accessors. VarIndex needs
        /// at least as many elements as VarName, otherwise the copy loop throws
        /// IndexOutOfRangeException.
        /// </summary>
        public ListViewItemSNMP(string[] items, int imageIndex, Color foreColor, Color backColor, Font font, string[] VarName, int[] VarIndex) : base(items, imageIndex, foreColor, backColor, font)
        {
            // Initialisation
            int a = 0;
            // GetUpperBound(0) + 1 is the length of a zero-based array: three names give an upper
            // bound of 2 and arrays of three slots.
            this.m_VariableName = new string[VarName.GetUpperBound(0) + 1];
            this.m_VariableIndex = new int[VarName.GetUpperBound(0) + 1];
            this.m_VariableOID = new string[VarName.GetUpperBound(0) + 1];
            this.m_VariableType = new WmuxCommonCS.GlobalConsts.VariableTypeConstants[VarName.GetUpperBound(0) + 1];
            this.m_VariableValue = new string[VarName.GetUpperBound(0) + 1];
            // Starts at the lower bound, which is 0 for ordinary C# arrays, so with three names
            // the loop copies slots 0, 1 and 2.
            a = VarName.GetLowerBound(0);
            while (a <= VarName.GetUpperBound(0))
            {
                this.m_VariableName[a] = VarName[a];
                this.m_VariableIndex[a] = VarIndex[a];
                a = a + 1;
            }
            // The font is also passed to the base constructor. A null font skips this assignment
            // and keeps whatever font the item already has.
            if (font != null)
            {
                this.Font = font;
            }
        }
        /// <summary>
        /// Runs the shorter constructor first through this(...), then allocates and fills the
        /// community array with the same slot count. VarCommunity must be at least as long as
        /// VarName.
        /// </summary>
        public ListViewItemSNMP(string[] items, int imageIndex, Color foreColor, Color backColor, Font font, string[] VarName, int[] VarIndex, WmuxCommonCS.GlobalConsts.eCommunityType[] VarCommunity) : this(items, imageIndex, foreColor, backColor, font, VarName, VarIndex)
        {
            // Initialisation
            int a = 0;
            this.m_VariableCommunity = new WmuxCommonCS.GlobalConsts.eCommunityType[VarName.GetUpperBound(0) + 1];
            a = VarName.GetLowerBound(0);
            while (a <= VarName.GetUpperBound(0))
            {
                this.m_VariableCommunity[a] = VarCommunity[a];
                a = a + 1;
            }
        }
        [Description("Variable.Name"), Category("SNMP")]
        public string get_VarName(int Index)
        {
            // Reads the slot directly, so Index must lie between 0 and the number of names minus
            // 1, the same range every unguarded accessor here requires.
            return this.m_VariableName[Index];
        }
        [Description("Variable.Name"), Category("SNMP")]
        string ISNMPControl.get_VarName(int Index)
        {
            return get_VarName(Index);
        }
        public void set_VarName(int Index, string Value)
        {
            this.m_VariableName[Index] = Value;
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
            return this.m_VariableValue[Index];
        }
        [Description("Variable.Value"), Category("SNMP")]
        string ISNMPControl.get_VarValue(int Index)
        {
            return get_VarValue(Index);
        }
        /// <summary>
        /// Stores the value and shows it in sub-item Index. Sub-item 0 is the item's own text, so
        /// slot 0 fills the first column and slot 2 the third. The sub-item must already exist,
        /// which depends on how many strings were passed as items.
        /// </summary>
        public void set_VarValue(int Index, string Value)
        {
            this.m_VariableValue[Index] = Value;
            this.SubItems[Index].Text = Value;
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
        /// <summary>
        /// Unlike the other accessors, this one is range-checked and never throws. It returns "-1"
        /// for a null array or an index outside 0 to length-1, and null for a slot whose
        /// identifier is still unassigned.
        /// </summary>
        [Description("Variable.OID"), Category("SNMP")]
        public string get_VarOID(int Index)
        {
            try {
                if (m_VariableOID != null && Index < m_VariableOID.Length && Index >= 0)
                {
                    return m_VariableOID[Index];
                }
                return "-1";
            }
            catch (Exception e)
            {
                // The range check above already handles bad indexes, so this path logs an
                // unexpected exception's stack trace and message and still answers "-1".
                ErrorLogger.addToLog(e.StackTrace, e.Message);
                return "-1";
            }
        }
        [Description("Variable.OID"), Category("SNMP")]
        string ISNMPControl.get_VarOID(int Index)
        {
            return get_VarOID(Index);
        }
        /// <summary>
        /// Ignores the call without error when the index is outside 0 to length-1, so -1 is never
        /// written.
        /// </summary>
        public void set_VarOID(int Index, string Value)
        {
            if (m_VariableOID != null && Index < m_VariableOID.Length && Index >= 0)
            {
                this.m_VariableOID[Index] = Value;
            }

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
            return this.m_VariableType[Index];
        }

        [Description("Variable.Type"), Category("SNMP")]
        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType(int Index)
        {
            return get_VarType(Index);
        }
        public void set_VarType(int Index, GlobalConsts.VariableTypeConstants Value)
        {
            this.m_VariableType[Index] = Value;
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
        [Description("Index"), Category("SNMP")]
        public string get_VarIndex(int Index)
        {
            // Returns the stored integer formatted as text; for example, 5 becomes "5".
            return System.Convert.ToString(this.m_VariableIndex[Index]);
        }
        [Description("Index"), Category("SNMP")]
        string ISNMPControl.get_VarIndex(int Index)
        {
            return get_VarIndex(Index);
        }
        public void set_VarIndex(int Index, string Value)
        {
            // Parses with Convert.ToInt32: null stores 0, text that is not numeric throws
            // FormatException, and an out-of-range number throws OverflowException, leaving the
            // slot unchanged.
            this.m_VariableIndex[Index] = System.Convert.ToInt32(Value);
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
        /// <summary>
        /// A single dirty flag covers every slot. No accessor here sets it, so callers must mark
        /// and clear it themselves.
        /// </summary>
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
        /// Reads the community array, which exists only when the eight-argument constructor built
        /// the item.
        /// </summary>
        public GlobalConsts.eCommunityType get_VarCommunity(System.Int32 Index)
        {
            return m_VariableCommunity[Index];
        }

        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity(System.Int32 Index)
        {
            return get_VarCommunity(Index);
        }
        public void set_VarCommunity(System.Int32 Index, WmuxCommonCS.GlobalConsts.eCommunityType Value)
        {
            m_VariableCommunity[Index] = Value;
        }
        void ISNMPControl.set_VarCommunity(System.Int32 Index, GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(Index, Value);
        }
        public GlobalConsts.eCommunityType get_VarCommunity()
        {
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
        /// Held as one value for the whole item, whatever the slot.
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
        /// <summary>
        /// Returns the runtime type's full name, such as WmuxSnmpMng.ListViewItemSNMP for this
        /// class. Index is ignored, so every slot reports the same type.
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
