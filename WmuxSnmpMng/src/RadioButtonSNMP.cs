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
    /// RadioButton SNMP object 
    ///</summary>
    ///<remarks>
    /// This object is a extension  for RadioButton object
    /// It giving the option to manage SNMP feature throw this 
    /// RadioButton object. Supperted SNMP feature are:
    /// 1) Community type
    /// 2) OID
    /// 3) Sand/Receive Data
    /// 4) Index
    /// 
    /// In addition it given other featurs like Manage the object state.
    /// if the vlaue of the object was change or not.
    /// </remarks>
    [ToolboxBitmap(typeof (RadioButtonSNMP), "Icons.RadioButtonOrgSnmp.bmp")]
    public class RadioButtonSNMP : RadioButton, WmuxDALIntefaces.ISNMPControl
    {
        #region ISNMPControl Members

#pragma warning disable 0414
        /// <summary>
        /// Every Index parameter in this class is ignored. All overloads read and write these
        /// single fields, so index -1 and any other index give the same result.
        /// </summary>
        private string m_VariableName = "";
        private string m_VariableOID = "";
        /// <summary>
        /// Written by the IsDirty setter and by UpdateInitialValue, but the IsDirty getter never
        /// reads it. Dirtiness here comes only from comparing m_initialState with m_currentState.
        /// </summary>
        private bool m_bIsDirty ;

        /// <summary>
        /// Defaults to the enum's zero value until a caller sets a type.
        /// </summary>
        private GlobalConsts.VariableTypeConstants m_VariableType=0;  
        private GlobalConsts.eCommunityType m_Location
            = GlobalConsts.eCommunityType.COMMUNITY_NULL;
        
        private GlobalConsts.eCommunityType m_VariableCommunity 
            = GlobalConsts.eCommunityType.COMMUNITY_NULL;
        /// <summary>
        /// Stored as an int but exchanged as text through get_VarIndex and set_VarIndex.
        /// </summary>
        private int m_VariableIndex=0;

        /// <summary>
        /// Baseline Checked value last accepted as clean. Only the constructor and
        /// UpdateInitialValue change it.
        /// </summary>
        private bool m_initialState;
        /// <summary>
        /// Mirrors Checked. It is kept current by the CheckedChanged handler, not by set_VarValue
        /// directly.
        /// </summary>
        private bool m_currentState;
#pragma warning restore 0414

        private System.ComponentModel.IContainer components;

        #region Public Methods
        /// <summary>
        /// Get object community access type
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <returns>Object community access type</returns>
        [Description("Community")]
        [Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            // Index is not used. The control holds one community for all indexes.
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
            // Index is not used. The last value written wins for every index.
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
            // Locate uses the community enum type but is stored apart from m_VariableCommunity.
            // Setting one never changes the other.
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
            // Returns the runtime type's full name. A subclass therefore reports its own name, not
            // RadioButtonSNMP.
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
            // Index is not used. Returns "" until a name is set.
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
            // Stored as given, null included. Later readers of the name receive the same
            // reference.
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
            // Convert.ToString on a bool yields "True" or "False". This is the text sent as the
            // variable value.
            return Convert.ToString(Checked);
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
            // Convert.ToBoolean accepts "True"/"False" in any case and returns false for null. Any
            // other text, such as "1", throws FormatException, which reaches the caller. Changing
            // Checked raises CheckedChanged, which updates m_currentState, so a value loaded from
            // the device shows as dirty until IsDirty is set to false.
            Checked = Convert.ToBoolean(Value);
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
            // Index is not used. Returns "" until an OID is set.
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
            // Formats the stored int in the current culture. Example: 3 gives "3".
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
            // Calls the public method directly. The other interface wrappers follow the same
            // pattern.
            return get_VarIndex(Index);
        }

        /// <summary>
        /// Set object variable index value
        /// </summary>
        /// <param name="Index">Index of object</param>
        /// <param name="Value">Value to set</param>
        public void set_VarIndex(int Index, string Value)
        {
            // Convert.ToInt32 gives 0 for null. It throws FormatException for non-numeric text and
            // OverflowException beyond the int range. On a throw, the old index is kept.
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

        #endregion

        /// <summary>
        /// Get object state
        /// </summary>
        [Description("Is Dirty")]
        [Category("Action")]
        public bool IsDirty
        {
            // Get state: if mine initial state equal to my current state return false
            //    (it meen that my state was not change)else return true (it mean my state was
            //    change)
            get { return (!(m_initialState == m_currentState)); }

            // Set object state
            set 
            { 
                // Only false has an effect. Setting true stores a flag the getter ignores, so it
                // does not make the control report dirty.
                m_bIsDirty = value; 

                // if not DIRTY, update the PREV value
                // value is not DIRTY if it the same mean equal to initial value
                if (!m_bIsDirty)
                {
                    // Marking clean re-bases the baseline to the current Checked state. Example:
                    // initial false, user checks, so IsDirty is true; IsDirty = false makes
                    // initial true and IsDirty false.
                    UpdateInitialValue(m_currentState);
                }
                
            }
        }

        /// <summary>
        /// /// Get object state
        /// </summary>
        [Description("Is Dirty")]
        [Category("Action")]
        bool WmuxDALIntefaces.ISNMPControl.IsDirty
        {
            // Get state: if mine initial state equal to my current state return false
            //    (it meen that my state was not change)else return true (it mean my state was
            //    change)
            get { return (IsDirty); }

            // Set object state
            set { IsDirty = value; }
        }

        /// <summary>
        /// Class contructor
        /// </summary>
        /// <param name="Container">The parrent object</param>
        public RadioButtonSNMP(IContainer Container)
            : this()
        {
            // Registers with the designer's container so the container disposes this control along
            // with its other components.
            Container.Add(this);
        }

        /// <summary>
        /// Default class contructor
        /// </summary>
        public RadioButtonSNMP()
        {
            // Call Private method
            InitializeComponent();

            // Both states start equal, so a new control is not dirty. This holds even if Checked
            // is later set by the designer; that change does raise CheckedChanged, so designer-set
            // Checked = true will read as dirty until re-based.
            m_initialState = false;
            m_currentState = false;

        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="Disposing"></param>
        protected override void Dispose(bool Disposing)
        {
            // Only managed components are released, and only on explicit disposal, not from a
            // finalizer.
            if (Disposing && components != null)
                components.Dispose();

            // The base call must run on both paths so the underlying window handle is released.
            base.Dispose(Disposing);
        }

        /// <summary>
        /// Private method, that initialize the object
        /// </summary> 
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();

            this.CheckedChanged +=new EventHandler(RadioButtonSNMP_CheckedChanged);
        }

        /// <summary>
        /// Event of object state change
        /// </summary>
        /// <param name="sender">The event sender</param>
        /// <param name="e">The event arguments</param>
        private void RadioButtonSNMP_CheckedChanged(object sender, EventArgs e)
        {
            // Handler errors are logged instead of propagating out of the Windows Forms event.
            try
            {
                // Keeping only the latest state means checking then unchecking returns to the
                // baseline and IsDirty reads false again.
                m_currentState = this.Checked;
            }
            catch (Exception err)
            {
                // The log receives the stack trace first, then the message.
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }

        /// <summary>
        /// Update initial value of object to be equal to the scurrent object value
        /// </summary>
        /// <param name="p_newState">New object state</param>
        public void UpdateInitialValue(bool p_newState)
        {
            // The try is kept so any failure is logged, not thrown to the caller.
            try
            {
                // Callers pass the current Checked state after a successful send or load, so later
                // edits compare against it.
                m_initialState = p_newState;
                // Cleared together with the baseline so the stored flag matches the state the
                // getter reports.
                m_bIsDirty = false;
            }
            catch (Exception err)
            {
                ErrorLogger.addToLog(err.StackTrace, err.Message);
            }
        }
    }
}
