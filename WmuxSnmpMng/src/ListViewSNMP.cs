/*
 * A ListView that acts as an ISNMPControl. It keeps one SNMP variable's name, OID, value, type,
 * index, community and location in private fields. Its rows, cast to ListViewItemSNMP, carry their
 * own OIDs, names and communities for each row and column. Value reads and writes search the rows
 * by substring match, either on OID or on name plus community, copy the value into the first
 * matching cell and stop there. Every explicit ISNMPControl member forwards to the public member
 * of the same shape, and parameterless overloads forward with NOT_FOUND, which the indexed members
 * ignore.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using WmuxDALIntefaces;
using WmuxCommonCS;


namespace WmuxSnmpMng
{   
    public class ListViewSNMP : ListView, ISNMPControl
    {   
        /// <summary>
        /// Index passed by the parameterless overloads; no indexed member reads its Index argument,
        /// so it only fills the parameter.
        /// </summary>
        private const int NOT_FOUND = -1;   
        /// <summary>
        /// Holds the components container created in InitializeComponent; it is disposed together
        /// with the control.
        /// </summary>
        private IContainer components;

        /// <summary>
        /// Registers the control in the given container so disposing the container also disposes
        /// it; chaining to the default constructor runs InitializeComponent first.
        /// </summary>
        public ListViewSNMP(IContainer Container)
            : this()
        {
            Container.Add(this);
        }

        public ListViewSNMP()
        {
            InitializeComponent();
        }

        protected override void Dispose(bool disposing)
        {
            // Owned components are disposed only on an explicit Dispose call, not when called from
            // a finalizer.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        [System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
        }

        /// <summary>
        /// Becomes true only in the non-wildcard branch of set_VarValue(Name, Community, Value);
        /// nothing in this class sets it back to false.
        /// </summary>
        private bool m_bIsDirty;
        private string m_VariableName = "";
        /// <summary>
        /// Has no initializer, so it is null until some set_VarValue overload runs, and the value
        /// getters return null until then.
        /// </summary>
        private string m_VariableValue;
        private string m_VariableOID = "";
        private GlobalConsts.VariableTypeConstants m_VariableType;
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.CommunityNone;
        private GlobalConsts.eCommunityType m_VariableCommunity = GlobalConsts.eCommunityType.CommunityNone;
        private int m_VariableIndex;
        

        [Description("Community")]
        [Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            return m_VariableCommunity;
        }
        

        /// <summary>
        /// Explicit interface member that forwards to the public one, so both call paths share the
        /// same field.
        /// </summary>
        [Description("Community")]
        [Category("SNMP")]
        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity(int Index)
        {
            return get_VarCommunity(Index);
        }
        
        public void set_VarCommunity(int Index, GlobalConsts.eCommunityType Value)
        {
            m_VariableCommunity = Value;
        }
        
        void ISNMPControl.set_VarCommunity(int Index, GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(Index, Value);
        }

        public GlobalConsts.eCommunityType get_VarCommunity()
        {
            return get_VarCommunity(ListViewSNMP.NOT_FOUND);
        }


        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity()
        {
            return get_VarCommunity();
        }

        public void set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(NOT_FOUND, Value);
        }

        void ISNMPControl.set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(Value);
        }
        

        /// <summary>
        /// Stored and returned unchanged; nothing in this class reads it.
        /// </summary>
        [Description("Location")]
        [Category("Action")]
        public GlobalConsts.eCommunityType Locate
        {
            get { return m_Location; }
            set { m_Location = value; }
        }
        

        [Description("Location")]
        [Category("Action")]
        GlobalConsts.eCommunityType ISNMPControl.Locate
        {
            get { return Locate; }
            set { Locate = value; }
        }
        
        /// <summary>
        /// Returns the runtime type's full name, so a derived class reports its own name; Index is
        /// unused.
        /// </summary>
        public string get_Type(int Index)
        {
            return System.Convert.ToString(this.GetType());
        }


        string ISNMPControl.get_Type(int Index)
        {
            return get_Type(Index);
        }
        

        public string get_Type()
        {
            return get_Type(NOT_FOUND);
        }
        

        string ISNMPControl.get_Type()
        {
            return get_Type();
        }
        

        /// <summary>
        /// Returns the name of the first row whose OID contains this control's OID as a substring,
        /// not the stored name; rows whose OID is "-1" are skipped.
        /// </summary>
        [Description("Variable.Name")]
        [Category("SNMP")]
        public string get_VarName(int Index)
        {
            for (int loopIndex = 0; loopIndex <= Items.Count - 1; loopIndex++)
            {
                ListViewItemSNMP oLVI = (ListViewItemSNMP)Items[loopIndex];
                if (oLVI.get_VarOID() != "-1" && (oLVI.get_VarOID().IndexOf(get_VarOID()) != -1))
                {
                    // Returns the name that belongs to the row OID that matched.
                    return oLVI.get_VarName();
                }
            }

            // Reached when no row matches or the list is empty; falls back to the name stored by
            // set_VarName.
            return m_VariableName;
        }
        

        [Description("Variable.Name")]
        [Category("SNMP")]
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
            return get_VarName(ListViewSNMP.NOT_FOUND);
        }


        string ISNMPControl.get_VarName()
        {
            return get_VarName();
        }

        public void set_VarName(string Value)
        {
            set_VarName(NOT_FOUND, Value);
        }

        void ISNMPControl.set_VarName(string Value)
        {
            set_VarName(Value);
        }
        

        [Description("Variable.Value")]
        [Category("SNMP")]
        public string get_VarValue(int Index)
        {
            return m_VariableValue;
        }
        

        [Description("Variable.Value")]
        [Category("SNMP")]
        string ISNMPControl.get_VarValue(int Index)
        {
            return get_VarValue(Index);
        }
        
        public void set_VarValue(int Index, string Value)
        {
            // The field is written first because the loop below reads it back through
            // get_VarValue().
            m_VariableValue = Value;
            for (int loopIndex = 0; loopIndex <= Items.Count - 1; loopIndex++)
            {
                ListViewItemSNMP oLVI = (ListViewItemSNMP)Items[loopIndex];
                // Unlike get_VarName, rows whose OID is "-1" are not skipped here, and only the
                // first matching row is updated.
                if (oLVI.get_VarOID().IndexOf(get_VarOID()) != -1)
                {
                    // Column 1 is written, so a matching row needs at least two subitems or the
                    // indexer throws ArgumentOutOfRangeException.
                    oLVI.SubItems[1].Text = get_VarValue();
                    break;
                }
            }
        }
        
        void ISNMPControl.set_VarValue(int Index, string Value)
        {
            set_VarValue(Index, Value);
        }

        public string get_VarValue()
        {
            return get_VarValue(ListViewSNMP.NOT_FOUND);
        }

        string ISNMPControl.get_VarValue()
        {
            return get_VarValue();
        }

        public void set_VarValue(string Value)
        {
            set_VarValue(NOT_FOUND, Value);
        }

        void ISNMPControl.set_VarValue(string Value)
        {
            set_VarValue(Value);
        }

        /// <summary>
        /// Searches every row, and within it the OID of every column, for one containing OID, and
        /// returns that cell's text. If nothing matches, it returns the value last stored in the
        /// field, not any cell's text.
        /// </summary>
        public string get_VarValue(string OID)
        {
            for (int loopIndex = 0; loopIndex <= Items.Count - 1; loopIndex++)
            {
                ListViewItemSNMP oLVI = (ListViewItemSNMP)Items[loopIndex];
                // Runs up to Columns.Count, so a row that matches in some column must have a
                // subitem for that column.
                for (int loopIndex2 = 0; loopIndex2 <= Columns.Count - 1; loopIndex2++)
                {
                    if (oLVI.get_VarOID(loopIndex2).IndexOf(OID) != -1)
                    {
                        return oLVI.SubItems[loopIndex2].Text;
                    }
                }
            }

            return m_VariableValue;
        }
        
        public void set_VarValue(string OID, string Value)
        {
            // Stored before the search, so the field keeps the new value even when no cell
            // matches.
            m_VariableValue = Value;
            for (int loopIndex = 0; loopIndex <= Items.Count - 1; loopIndex++)
            {
                ListViewItemSNMP oLVI = (ListViewItemSNMP)Items[loopIndex];
                for (int loopIndex2 = 0; loopIndex2 <= Columns.Count - 1; loopIndex2++)
                {
                    if (oLVI.get_VarOID(loopIndex2).IndexOf(OID) != -1)
                    {
                        oLVI.SubItems[loopIndex2].Text = get_VarValue();
                        // Stops at the first matching cell across all rows, so later rows with the
                        // same OID keep their old text.
                        return;
                    }
                }
            }
        }

        /// <summary>
        /// Name and Community are ignored; this returns the value stored by the last call to any
        /// set_VarValue overload.
        /// </summary>
        public string get_VarValue(string Name, GlobalConsts.eCommunityType Community)
        {
            return m_VariableValue;
        }

        public void set_VarValue(string Name, GlobalConsts.eCommunityType Community, string Value)
        {
            m_VariableValue = Value;
            // Looks for the first cell whose column name contains Name and whose column community
            // equals Community, writes the value there and returns.
            for (int loopIndex = 0; loopIndex <= Items.Count - 1; loopIndex++)
            {
                ListViewItemSNMP oLVI = (ListViewItemSNMP)Items[loopIndex];
                int loopIndex2 = 0;
                // The try covers one row, so an exception is logged and the scan moves on to the
                // next row.
                try
                {

                    for (loopIndex2 = 0; loopIndex2 <= Columns.Count - 1; loopIndex2++)
                    {
                        if (oLVI.get_VarName(loopIndex2).IndexOf(Name) != -1 && oLVI.get_VarCommunity(loopIndex2) == Community)
                        {
                            // A column name containing "*" makes the cell accumulate. An empty
                            // cell takes the value, a cell without "." gets "." plus the value
                            // appended, and a cell that already holds a "." is replaced. Writing
                            // "3", then "7", then "9" gives "3", then "3.7", then "9".
                            if (oLVI.get_VarName(loopIndex2).IndexOf("*") != -1)
                            {
                                if (Convert.ToString(oLVI.SubItems[loopIndex2].Text) != "")
                                {
                                    if (oLVI.SubItems[loopIndex2].Text.IndexOf(".") != -1)
                                    {
                                        oLVI.SubItems[loopIndex2].Text = get_VarValue();
                                    }
                                    else
                                    {
                                        oLVI.SubItems[loopIndex2].Text = oLVI.SubItems[loopIndex2].Text + "." + get_VarValue();
                                    }
                                }
                                else
                                {
                                    oLVI.SubItems[loopIndex2].Text = get_VarValue();
                                }
                            }
                            else
                            {
                                oLVI.SubItems[loopIndex2].Text = get_VarValue(); 
                                // Only this branch marks the control dirty; wildcard writes leave
                                // IsDirty unchanged.
                                m_bIsDirty = true;
                            }
                            return;
                        }
                    }
                }
                catch (Exception ex)
                {
                    // Logs the stack trace and message, then continues with the next row instead
                    // of rethrowing.
                    ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                }
            }
        }

        [Description("Variable.OID")]
        [Category("SNMP")]
        public string get_VarOID(int Index)
        {
            return m_VariableOID;
        }
        

        [Description("Variable.OID")]
        [Category("SNMP")]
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
            return get_VarOID(ListViewSNMP.NOT_FOUND);
        }

        string ISNMPControl.get_VarOID()
        {
            return get_VarOID();
        }

        public void set_VarOID(string Value)
        {
            set_VarOID(NOT_FOUND, Value);
        }

        void ISNMPControl.set_VarOID(string Value)
        {
            set_VarOID(Value);
        }

        [Description("Variable.Type")]
        [Category("SNMP")]
        public GlobalConsts.VariableTypeConstants get_VarType(int Index)
        {
            return m_VariableType;
        }

        [Description("Variable.Type")]
        [Category("SNMP")]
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
            return get_VarType(ListViewSNMP.NOT_FOUND);
        }

        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType()
        {
            return get_VarType();
        }

        public void set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            set_VarType(NOT_FOUND, Value);
        }

        void ISNMPControl.set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            set_VarType(Value);
        }

        [Description("Index")]
        [Category("SNMP")]
        public string get_VarIndex(int Index)
        {
            // Formats the stored int as a decimal string, so before any set_VarIndex call it
            // returns "0".
            return System.Convert.ToString(m_VariableIndex);
        }

        [Description("Index")]
        [Category("SNMP")]
        string ISNMPControl.get_VarIndex(int Index)
        {
            return get_VarIndex(Index);
        }
        
        public void set_VarIndex(int Index, string Value)
        {
            // Convert.ToInt32 throws FormatException for non-numeric text and OverflowException
            // outside the int range; a null string gives 0.
            m_VariableIndex = System.Convert.ToInt32(Value);
        }
        
        void ISNMPControl.set_VarIndex(int Index, string Value)
        {
            set_VarIndex(Index, Value);
        }

        public string get_VarIndex()
        {
            return get_VarIndex(ListViewSNMP.NOT_FOUND);
        }

        string ISNMPControl.get_VarIndex()
        {
            return get_VarIndex();
        }

        public void set_VarIndex(string Value)
        {
            set_VarIndex(NOT_FOUND, Value);
        }

        void ISNMPControl.set_VarIndex(string Value)
        {
            set_VarIndex(Value);
        }

        [Description("Is Dirty")]
        [Category("Action")]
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


        [Description("Is Dirty")]
        [Category("Action")]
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

    }
} // END NAMESPACE
