/*
 * A numeric text box that implements ISNMPControl. It keeps the SNMP variable's name, OID, type,
 * index, community and location in private fields, while the variable's value lives directly in
 * the control's Text. Every explicit interface member forwards to the matching public member, and
 * each parameterless overload forwards to the indexed one with -1, an Index that no indexed member
 * reads. The constructor subscribes to the base class's ValueChanged event, and the handler sets
 * IsDirty, so every change that event reports marks the control dirty until something writes the
 * flag false.
 */
using System;
using System.ComponentModel;
using WmuxCommonCS;
using WmuxDALIntefaces;
using System.Windows.Forms;


namespace WmuxSnmpMng
{   
    public class NumericalTextBoxSNMP : NumericalTextBox, ISNMPControl
    {   
        /// <summary>
        /// Created in the constructor; being internal, code elsewhere in this assembly can reach it
        /// to flag input errors on this box.
        /// </summary>
        internal System.Windows.Forms.ErrorProvider epBasic;
        /// <summary>
        /// Set true by the ValueChanged handler; only a write to IsDirty from outside clears it.
        /// </summary>
        private bool m_bIsDirty;
        private string m_VariableName = "";
        private string m_VariableOID = "";
        private GlobalConsts.VariableTypeConstants m_VariableType;
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.CommunityNone;
        private GlobalConsts.eCommunityType m_VariableCommunity = GlobalConsts.eCommunityType.CommunityNone;
        /// <summary>
        /// Holds the number parsed by set_VarIndex; defaults to 0.
        /// </summary>
        private int m_VariableIndex;
        

        [Description("Community")]
        [Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            // Index is ignored; one community is kept per control.
            return m_VariableCommunity;
        }
        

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
            // -1 only fills the Index parameter, which the indexed overload does not read.
            return get_VarCommunity(-1);
        }


        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity()
        {
            return get_VarCommunity();
        }

        public void set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(-1, Value);
        }

        void ISNMPControl.set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            set_VarCommunity(Value);
        }
        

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
        
        public string get_Type(int Index)
        {
            // Returns the runtime type's full name, so a derived class reports its own name.
            return this.GetType().ToString();
        }


        string ISNMPControl.get_Type(int Index)
        {
            return get_Type(Index);
        }
        

        public string get_Type()
        {
            return get_Type(-1);
        }
        

        string ISNMPControl.get_Type()
        {
            return get_Type();
        }
        

        [Description("Variable.Name")]
        [Category("SNMP")]
        public string get_VarName(int Index)
        {
            // Returns the stored name as is; unlike the list view, there are no rows to search.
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
            m_VariableName = Convert.ToString(Value);
        }
        
        void ISNMPControl.set_VarName(int Index, string Value)
        {
            set_VarName(Index, Value);
        }

        public string get_VarName()
        {
            return get_VarName(-1);
        }


        string ISNMPControl.get_VarName()
        {
            return get_VarName();
        }

        public void set_VarName(string Value)
        {
            set_VarName(-1, Value);
        }

        void ISNMPControl.set_VarName(string Value)
        {
            set_VarName(Value);
        }
        

        [Description("Variable.Value")]
        [Category("SNMP")]
        public virtual string get_VarValue(int Index)
        {
            // Reads the live Text, so the result includes whatever the user has typed.
            return this.Text;
        }
        

        [Description("Variable.Value")]
        [Category("SNMP")]
        string ISNMPControl.get_VarValue(int Index)
        {
            return get_VarValue(Index);
        }
        
        public virtual void set_VarValue(int Index, string Value)
        {
            // There is no separate value field; the value is written straight into Text, so
            // get_VarValue sees it at once.
            this.Text = Convert.ToString(Value);
        }
        
        void ISNMPControl.set_VarValue(int Index, string Value)
        {
            set_VarValue(Index, Value);
        }

        public virtual string get_VarValue()
        {
            // Calls the virtual indexed overload, so an override of get_VarValue(int) is used here
            // too.
            return get_VarValue(-1);
        }

        string ISNMPControl.get_VarValue()
        {
            return get_VarValue();
        }

        public virtual void set_VarValue(string Value)
        {
            // Routes through the virtual indexed setter, so an override of set_VarValue(int,
            // string) also handles this path.
            set_VarValue(-1, Value);
        }

        void ISNMPControl.set_VarValue(string Value)
        {
            set_VarValue(Value);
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
            // Stored as given; no format check is made on the OID text.
            m_VariableOID = Convert.ToString(Value);
        }
        
        void ISNMPControl.set_VarOID(int Index, string Value)
        {
            set_VarOID(Index, Value);
        }

        public string get_VarOID()
        {
            return get_VarOID(-1);
        }

        string ISNMPControl.get_VarOID()
        {
            return get_VarOID();
        }

        public void set_VarOID(string Value)
        {
            set_VarOID(-1, Value);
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
            return get_VarType(-1);
        }

        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType()
        {
            return get_VarType();
        }

        public void set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            set_VarType(-1, Value);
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
            return get_VarIndex(-1);
        }

        string ISNMPControl.get_VarIndex()
        {
            return get_VarIndex();
        }

        public void set_VarIndex(string Value)
        {
            set_VarIndex(-1, Value);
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

        

        public NumericalTextBoxSNMP()
        {
            epBasic = new System.Windows.Forms.ErrorProvider();

            // Hooks the base class's ValueChanged event, not TextChanged, so dirtiness follows
            // whatever that event reports.
            this.ValueChanged += TextBoxSNMP_TextChanged;
        }

        private void TextBoxSNMP_TextChanged(object sender, EventArgs e)
        {
            // Any exception is logged through ErrorLogger instead of propagating out of the event
            // raise.
            try
            {
                IsDirty = true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
    }
} // END NAMESPACE
