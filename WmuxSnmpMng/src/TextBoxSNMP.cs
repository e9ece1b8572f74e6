#region Using

using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WmuxCommonCS;

#endregion

namespace WmuxSnmpMng
{
    ///<summary>
    /// TextBox SNMP object 
    ///</summary>
    ///<remarks>
    /// This object is a extension  for TextBox object
    /// It giving the option to manage SNMP feature throw this 
    /// TextBox object. Supperted SNMP feature are:
    /// 1) Community type
    /// 2) OID
    /// 3) Sand/Receive Data
    /// 4) Index
    /// 
    /// In addition it given other featurs like Manage the object state.
    /// if the vlaue of the object was change or not.
    /// </remarks>
    [ToolboxBitmap(typeof(TextBoxSNMP), "Icons.TextBoxSnmp.bmp")]
    public class TextBoxSNMP : TextBox, WmuxDALIntefaces.ISNMPControl
    {
        #region ISNMPControl Members
        
#pragma warning disable 0414
        /// <summary>
        /// Every Index parameter in this class is ignored. All overloads share these single fields.
        /// </summary>
        private string m_VariableName = "";
        private string m_VariableOID = "";
        /// <summary>
        /// Set true by every TextChanged, including programmatic ones. Only a caller assigning
        /// IsDirty = false clears it.
        /// </summary>
        private bool m_bIsDirty ;

        /// <summary>
        /// Defaults to the enum's zero value until set.
        /// </summary>
        private GlobalConsts.VariableTypeConstants m_VariableType=0;  
        private GlobalConsts.eCommunityType m_Location
            = GlobalConsts.eCommunityType.COMMUNITY_NULL;

        private GlobalConsts.eCommunityType m_VariableCommunity 
            = GlobalConsts.eCommunityType.COMMUNITY_NULL;
        /// <summary>
        /// Stored as an int, exchanged as text through the index methods.
        /// </summary>
        private int m_VariableIndex=0;
#pragma warning restore 0414

        /// <summary>
        /// Created in the constructor but not used by any code in this class. It is internal, so
        /// other classes in the same assembly can reach it.
        /// </summary>
        internal System.Windows.Forms.ErrorProvider epBasic;

        /// <summary>
        /// Get object community access type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object community access type</returns>
        [Description("Community")]
        [Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            // Index is not used.
            return m_VariableCommunity;
        }

        /// <summary>
        /// Get object community access type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object community access type</returns>
        [Description("Community")]
        [Category("SNMP")]
        GlobalConsts.eCommunityType WmuxDALIntefaces.ISNMPControl.get_VarCommunity(Int32 Index)
        {
            //call Public get
            return (get_VarCommunity(Index));
        }

        /// <summary>
        /// Set Object community access type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Community access type</param>
        public void set_VarCommunity(int Index, GlobalConsts.eCommunityType Value)
        {
            // Index is not used. The last value written wins.
            m_VariableCommunity = Value;
        }

        /// <summary>
        /// Set Object community access type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Community access type</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarCommunity(int Index, GlobalConsts.eCommunityType Value)
        {
            // Call Public method
            set_VarCommunity(Index, Value);
        }

        /// <summary>
        /// Get object community access type
        /// </summary>
        /// <returns>Object community access type</returns>
        public GlobalConsts.eCommunityType get_VarCommunity()
        {
            // Call Public method
            return (get_VarCommunity(-1));
        }

        /// <summary>
        /// Get object community access type
        /// </summary>
        /// <returns>Object community access type</returns>
        GlobalConsts.eCommunityType WmuxDALIntefaces.ISNMPControl.get_VarCommunity()
        {
            // Call Public method
            return (get_VarCommunity());
        }

        /// <summary>
        /// Set Object community access type
        /// </summary>
        /// <param name="Value">Community access type</param>
        public void set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            // Call Public method
            set_VarCommunity(-1, Value);
        }

        /// <summary>
        /// Set Object community access type
        /// </summary>
        /// <param name="Value">Community access type</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            // Call Public method
            set_VarCommunity(Value);
        }

        /// <summary>
        /// Get/Set location of object 
        /// </summary>
        [Description("Location")]
        [Category("Action")]
        public GlobalConsts.eCommunityType Locate
        {
            // Stored apart from m_VariableCommunity, although it has the same enum type.
            get { return m_Location; }
            set { m_Location = value; }
        }

        /// <summary>
        /// Get/Set location of object 
        /// </summary>
        [Description("Location")]
        [Category("Action")]
        GlobalConsts.eCommunityType WmuxDALIntefaces.ISNMPControl.Locate
        {
            get { return (Locate); }
            set { Locate = value; }
        }

        /// <summary>
        /// Get object type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>String that define object type</returns>
        public string get_Type(int Index)
        {
            // Returns the runtime type's full name, so a subclass such as SSIDTextBox reports its
            // own name.
            return this.GetType().ToString();
        }

        /// <summary>
        /// Get object type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>String that define object type</returns>
        string WmuxDALIntefaces.ISNMPControl.get_Type(int Index)
        {
            // Call Public method
            return get_Type(Index);
        }

        /// <summary>
        /// Get object type
        /// </summary>
        /// <returns>String that define object type</returns>
        public string get_Type()
        {
            // Call Public method
            return get_Type(-1);
        }

        /// <summary>
        /// Get object type
        /// </summary>
        /// <returns>String that define object type</returns>
        string WmuxDALIntefaces.ISNMPControl.get_Type()
        {
            // Call Public method
            return get_Type();
        }

        /// <summary>
        /// Get variable name
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable name</returns>
        [Description("Variable.Name")]
        [Category("SNMP")]
        public string get_VarName(int Index)
        {
            // Index is not used. Returns "" until set.
            return m_VariableName;
        }

        /// <summary>
        /// Get variable name
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable name</returns>
        [Description("Variable.Name")]
        [Category("SNMP")]
        string WmuxDALIntefaces.ISNMPControl.get_VarName(int Index)
        {
            // Call Public method
            return get_VarName(Index);
        }

        /// <summary>
        /// Set varibale name
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        public void set_VarName(int Index, string Value)
        {
            // Stored as given, null included.
            m_VariableName = Value;
        }

        /// <summary>
        /// Set varibale name
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarName(int Index, string Value)
        {
            // Call Public method
            set_VarName(Index, Value);
        }

        /// <summary>
        /// Get variable name
        /// </summary>
        /// <returns>Object variable name</returns>
        public string get_VarName()
        {
            // Call Public method
            return get_VarName(-1);
        }

        /// <summary>
        /// Get variable name
        /// </summary>
        /// <returns>Object variable name</returns>
        string WmuxDALIntefaces.ISNMPControl.get_VarName()
        {
            // Call Public method
            return get_VarName();
        }

        /// <summary>
        /// Set variable name
        /// </summary>
        /// <param name="Value">Value to set</param>
        public void set_VarName(string Value)
        {
            // Call Public method
            set_VarName(-1, Value);
        }

        /// <summary>
        /// Set variable name
        /// </summary>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarName(string Value)
        {
            // Call Public method
            set_VarName(Value);
        }

        /// <summary>
        /// Get variable value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable value</returns>
        [Description("Variable.Value")]
        [Category("SNMP")]
        public virtual string get_VarValue(int Index)
        {
            // Returns the raw text. Subclasses may override this to add content, as SSIDTextBox
            // does.
            return this.Text;
        }

        /// <summary>
        /// Get variable value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable value</returns>
        [Description("Variable.Value")]
        [Category("SNMP")]
        string WmuxDALIntefaces.ISNMPControl.get_VarValue(int Index)
        {
            // Call Public method
            return get_VarValue(Index);
        }

        /// <summary>
        /// Set variable value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        public virtual void set_VarValue(int Index, string Value)
        {
            // Assigning Text raises TextChanged, which sets IsDirty. After loading device values,
            // callers must set IsDirty = false for the control to read as unchanged.
            this.Text = Value;
        }

        /// <summary>
        /// Set variable value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarValue(int Index, string Value)
        {
            // Call Public method
            set_VarValue(Index, Value);
        }

        /// <summary>
        /// Get variable value
        /// </summary>
        /// <returns>Object variable value</returns>
        public virtual string get_VarValue()
        {
            // Call Public method
            return get_VarValue(-1);
        }

        /// <summary>
        /// Get variable value
        /// </summary>
        /// <returns>Object variable value</returns>
        string WmuxDALIntefaces.ISNMPControl.get_VarValue()
        {
            // Call Public method
            return get_VarValue();
        }

        /// <summary>
        /// Set variable value
        /// </summary>
        /// <param name="Value">Value to set</param>
        public virtual void set_VarValue(string Value)
        {
            // Call Public method
            set_VarValue(-1, Value);
        }

        /// <summary>
        /// Set variable value
        /// </summary>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarValue(string Value)
        {
            // Call Public method
            set_VarValue(Value);
        }

        /// <summary>
        /// Get variable OID
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable OID</returns>
        [Description("Variable.OID")]
        [Category("SNMP")]
        public string get_VarOID(int Index)
        {
            // Index is not used. Returns "" until set.
            return m_VariableOID;
        }

        /// <summary>
        /// Get variable OID
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable OID</returns>
        [Description("Variable.OID")]
        [Category("SNMP")]
        string WmuxDALIntefaces.ISNMPControl.get_VarOID(int Index)
        {
            // Call Public method
            return get_VarOID(Index);
        }

        /// <summary>
        /// Set variable OID
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        public void set_VarOID(int Index, string Value)
        {
            // Stored as given, with no format check.
            m_VariableOID = Value;
        }

        /// <summary>
        /// Set variable OID
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarOID(int Index, string Value)
        {
            // Call Public method
            set_VarOID(Index, Value);
        }

        /// <summary>
        /// Get variable OID
        /// </summary>
        /// <returns>Object variable OID</returns>
        public string get_VarOID()
        {
            // Call Public method
            return get_VarOID(-1);
        }

        /// <summary>
        /// Get variable OID
        /// </summary>
        /// <returns>Object variable OID</returns>
        string WmuxDALIntefaces.ISNMPControl.get_VarOID()
        {
            // Call Public method
            return get_VarOID();
        }

        /// <summary>
        /// Set variable OID
        /// </summary>
        /// <param name="Value">Value to set</param>
        public void set_VarOID(string Value)
        {
            // Call Public method
            set_VarOID(-1, Value);
        }

        /// <summary>
        /// Set variable OID
        /// </summary>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarOID(string Value)
        {
            // Call Public method
            set_VarOID(Value);
        }

        /// <summary>
        /// Get object variable type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable type</returns>
        [Description("Variable.Type")]
        [Category("SNMP")]
        public GlobalConsts.VariableTypeConstants get_VarType(Int32 Index)
        {
            // Index is not used.
            return m_VariableType;
        }

        /// <summary>
        /// Get object variable type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable type</returns>
        [Description("Variable.Type")]
        [Category("SNMP")]
        GlobalConsts.VariableTypeConstants WmuxDALIntefaces.ISNMPControl.get_VarType(Int32 Index)
        {
            // Call Public method
            return get_VarType(Index);
        }

        /// <summary>
        /// Set object variable type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        public void set_VarType(int Index, GlobalConsts.VariableTypeConstants Value)
        {
            // Index is not used.
            m_VariableType = Value;
        }

        /// <summary>
        /// Set object variable type
        /// </summary>
        /// <param name="Index">Index of object></param>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarType(Int32 Index, GlobalConsts.VariableTypeConstants Value)
        {
            // Call Public method
            set_VarType(Index, Value);
        }

        /// <summary>
        /// Get object variable type
        /// </summary>
        /// <returns>Object variable type</returns>
        public GlobalConsts.VariableTypeConstants get_VarType()
        {
            // Call Public method
            return get_VarType(-1);
        }

        /// <summary>
        /// Get object variable type
        /// </summary>
        /// <returns>Object variable type</returns>
        GlobalConsts.VariableTypeConstants WmuxDALIntefaces.ISNMPControl.get_VarType()
        {
            // Call Public method
            return get_VarType();
        }

        /// <summary>
        /// Set object variable type
        /// </summary>
        /// <param name="Value">Value to set</param>
        public void set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            // Call Public method
            set_VarType(-1, Value);
        }

        /// <summary>
        /// Set object variable type
        /// </summary>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            // Call Public method
            set_VarType(Value);
        }

        /// <summary>
        /// Get variable index value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable index value</returns>
        [Description("Index")]
        [Category("SNMP")]
        public string get_VarIndex(int Index)
        {
            // Formats the stored int. Example: 12 gives "12".
            return Convert.ToString(m_VariableIndex);
        }

        /// <summary>
        /// Get variable index value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object variable index value</returns>
        [Description("Index")]
        [Category("SNMP")]
        string WmuxDALIntefaces.ISNMPControl.get_VarIndex(int Index)
        {
            // Calls the public method directly.
            return get_VarIndex(Index);
        }

        /// <summary>
        /// Set object variable index value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        public void set_VarIndex(int Index, string Value)
        {
            // Convert.ToInt32 gives 0 for null. It throws FormatException or OverflowException for
            // bad text, and on a throw the old index is kept.
            m_VariableIndex = Convert.ToInt32(Value);
        }

        /// <summary>
        /// Set object variable index value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarIndex(int Index, string Value)
        {
            // Call Public method
            set_VarIndex(Index, Value);
        }

        /// <summary>
        /// Get object variable index value
        /// </summary>
        /// <returns>Object variable index value</returns>
        public string get_VarIndex()
        {
            // Call Public method
            return get_VarIndex(-1);
        }

        /// <summary>
        /// Get object variable index value
        /// </summary>
        /// <returns>Object variable index value</returns>
        string WmuxDALIntefaces.ISNMPControl.get_VarIndex()
        {
            // Call Public method
            return get_VarIndex();
        }

        /// <summary>
        /// Get variable index value
        /// </summary>
        /// <param name="Value">Value to set</param>
        public void set_VarIndex(string Value)
        {
            // Call Public method
            set_VarIndex(-1, Value);
        }

        /// <summary>
        /// Get variable index value
        /// </summary>
        /// <param name="Value">Value to set</param>
        void WmuxDALIntefaces.ISNMPControl.set_VarIndex(string Value)
        {
            // Call Public method
            set_VarIndex(Value);
        }
        #endregion

        /// <summary>
        /// Get object state
        /// </summary>
        [Description("Is Dirty")]
        [Category("Action")]
        public bool IsDirty
        {
            // Get object state (true/false)
            get { return (m_bIsDirty); }

            // Set object state
            set { m_bIsDirty = value; }
        }

        /// <summary>
        /// Get object state
        /// </summary>
        [Description("Is Dirty")]
        [Category("Action")]
        bool WmuxDALIntefaces.ISNMPControl.IsDirty
        {
            // Get object state (true/false)
            get { return (IsDirty); }

            // Set object state
            set { IsDirty = value; }
        }

        /// <summary>
        /// Event fired when object state is changed
        /// </summary>
        /// <param name="sender">The event sender</param>
        /// <param name="e">The event arguments</param>
        private void TextBoxSNMP_TextChanged(object sender, EventArgs e)
        {
            // Handler errors are logged so they do not escape the Windows Forms event.
            try
            {
                // Any text change marks the control dirty, including one back to the original
                // text. There is no comparison with a baseline here.
                IsDirty = true;
            }
            catch (Exception err)
            {
                // The log receives the stack trace first, then the message.
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        /// <summary>
        /// Default class contructor
        /// </summary>
        public TextBoxSNMP()
        {
            // This is the only constructor. Unlike the other controls, it creates no components
            // container.
            this.epBasic = new System.Windows.Forms.ErrorProvider();

            // Subscribed here so that every text assignment, including one from set_VarValue,
            // marks the control dirty.
            this.TextChanged += new System.EventHandler(this.TextBoxSNMP_TextChanged);
        }
    }
}
