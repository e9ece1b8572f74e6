/*
 * A Windows Forms check box that carries one SNMP variable binding (name, OID, value, type, index,
 * community and location), each exposed through ISNMPControl. Every get_/set_ method with an Index
 * parameter ignores that index and reads or writes a single field. The overloads without an index
 * pass -1, and each explicit ISNMPControl member forwards to its public counterpart. The value
 * string and CheckState follow each other both ways: set_VarValue moves the box when given a
 * CheckState name, and any change of Checked runs CheckBoxSNMP_CheckedChanged, which marks the
 * control dirty and writes the new state name back as the value.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;

using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    /// <summary>
    /// Summary description for CheckBoxSNMP.
    /// </summary>
    public class CheckBoxSNMP : System.Windows.Forms.CheckBox, ISNMPControl
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// InitializeComponent attaches the CheckedChanged handler, so value syncing and dirty
        /// marking are active from construction.
        /// </summary>
        public CheckBoxSNMP()
        {
            // This call is required by the Windows.Forms Designer.
            InitializeComponent();
        }

        /// <summary>
        /// Adds the control to the given container, so disposing the container also disposes this
        /// control; a null Container throws at Container.Add.
        /// </summary>
        public CheckBoxSNMP(System.ComponentModel.IContainer Container)
            : this()
        {
            Container.Add(this);
        }

        /// <summary>
        /// These fields back the single binding. Strings start empty, both community fields start
        /// as Local, the index starts at 0, and the type starts at the enum's zero value because it
        /// has no initializer.
        /// </summary>
        private string m_VariableName = "";
        private string m_VariableOID = "";
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.Local;
        private GlobalConsts.eCommunityType m_VariableCommunity = GlobalConsts.eCommunityType.Local;
        /// <summary>
        /// Set to true by CheckBoxSNMP_CheckedChanged; nothing in this class clears it except a
        /// caller writing IsDirty.
        /// </summary>
        private bool m_bIsDirty = false;
        private string m_VariableValue = "";
        private GlobalConsts.VariableTypeConstants m_VariableType;
        private int m_VariableIndex = 0;

        // ControlArray code.
        #region ControlArray Code
        [Description("Community")]
        [Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            // Index is not consulted; the control stores one community, so every index returns the
            // same value.
            return m_VariableCommunity;
        }

        [Description("Community")]
        [Category("SNMP")]
        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity(int Index)
        {
            return this.get_VarCommunity(Index);
        }

        public void set_VarCommunity(int Index, GlobalConsts.eCommunityType Value)
        {
            m_VariableCommunity = Value;
        }

        void ISNMPControl.set_VarCommunity(int Index, GlobalConsts.eCommunityType Value)
        {
            this.set_VarCommunity(Index, Value);
        }

        /// <summary>
        /// Index-free form for callers that treat the control as a single item; the -1 only fills
        /// the indexed signature, which ignores it.
        /// </summary>
        public GlobalConsts.eCommunityType get_VarCommunity()
        {
            return this.get_VarCommunity(-1);
        }

        GlobalConsts.eCommunityType ISNMPControl.get_VarCommunity()
        {
            return this.get_VarCommunity();
        }

        public void set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            this.set_VarCommunity(-1, Value);
        }

        void ISNMPControl.set_VarCommunity(GlobalConsts.eCommunityType Value)
        {
            this.set_VarCommunity(Value);
        }

        /// <summary>
        /// Kept apart from VarCommunity although both hold an eCommunityType; setting one leaves
        /// the other unchanged.
        /// </summary>
        [Description("Location")]
        [Category("Action")]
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

        [Description("Location")]
        [Category("Action")]
        GlobalConsts.eCommunityType ISNMPControl.Locate
        {
            get
            {
                return this.Locate;
            }
            set
            {
                this.Locate = value;
            }
        }
        #endregion

        // ControlArray code.
        #region ControlArray Code
        [Description("Variable.Name")]
        [Category("SNMP")]
        public string get_VarName(int Index)
        {
            return m_VariableName;
        }

        [Description("Variable.Name")]
        [Category("SNMP")]
        string ISNMPControl.get_VarName(int Index)
        {
            return this.get_VarName(Index);
        }

        public void set_VarName(int Index, string Value)
        {
            m_VariableName = Value;
        }

        void ISNMPControl.set_VarName(int Index, string Value)
        {
            this.set_VarName(Index, Value);
        }

        public string get_VarName()
        {
            return this.get_VarName(-1);
        }

        string ISNMPControl.get_VarName()
        {
            return this.get_VarName();
        }

        public void set_VarName(string Value)
        {
            this.set_VarName(-1, Value);
        }

        void ISNMPControl.set_VarName(string Value)
        {
            this.set_VarName(Value);
        }
        #endregion

        // ControlArray code.
        #region ControlArray Code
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
            return this.get_VarValue(Index);
        }

        public void set_VarValue(int Index, string Value)
        {
            // The raw string is stored first, so get_VarValue returns exactly what was passed even
            // when it matches no CheckState name.
            m_VariableValue = Value;
            // Only the exact names that CheckState.ToString() produces, "Checked" and "Unchecked",
            // move the box; "Indeterminate", other spellings or null leave CheckState alone. When
            // this changes the Checked property, CheckedChanged fires, sets IsDirty and calls back
            // here with the same name. That second call finds CheckState already matching, so no
            // further event fires.
            if (Value == CheckState.Checked.ToString())
            {
                this.CheckState = CheckState.Checked;
            }
            else if (Value == CheckState.Unchecked.ToString())
            {
                this.CheckState = CheckState.Unchecked;
            }
        }

        void ISNMPControl.set_VarValue(int Index, string Value)
        {
            this.set_VarValue(Index, Value);
        }

        public string get_VarValue()
        {
            return this.get_VarValue(-1);
        }

        string ISNMPControl.get_VarValue()
        {
            return this.get_VarValue();
        }

        public void set_VarValue(string Value)
        {
            this.set_VarValue(-1, Value);
        }

        void ISNMPControl.set_VarValue(string Value)
        {
            this.set_VarValue(Value);
        }
        #endregion

        // ControlArray code.
        #region ControlArray Code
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
            return this.get_VarOID(Index);
        }

        public void set_VarOID(int Index, string Value)
        {
            m_VariableOID = Value;
        }

        void ISNMPControl.set_VarOID(int Index, string Value)
        {
            this.set_VarOID(Index, Value);
        }

        public string get_VarOID()
        {
            return this.get_VarOID(-1);
        }

        string ISNMPControl.get_VarOID()
        {
            return this.get_VarOID();
        }

        public void set_VarOID(string Value)
        {
            this.set_VarOID(-1, Value);
        }

        void ISNMPControl.set_VarOID(string Value)
        {
            this.set_VarOID(Value);
        }
        #endregion

        // ControlArray code.
        #region ControlArray Code
        [Description("Variable.Type")]
        [Category("SNMP")]
        public GlobalConsts.VariableTypeConstants get_VarType(int Index)
        {
            // Returns the enum's zero value until set_VarType is called.
            return m_VariableType;
        }

        [Description("Variable.Type")]
        [Category("SNMP")]
        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType(int Index)
        {
            return this.get_VarType(Index);
        }

        public void set_VarType(int Index, GlobalConsts.VariableTypeConstants Value)
        {
            m_VariableType = Value;
        }

        void ISNMPControl.set_VarType(int Index, GlobalConsts.VariableTypeConstants Value)
        {
            this.set_VarType(Index, Value);
        }

        public GlobalConsts.VariableTypeConstants get_VarType()
        {
            return this.get_VarType(-1);
        }

        GlobalConsts.VariableTypeConstants ISNMPControl.get_VarType()
        {
            return this.get_VarType();
        }

        public void set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            this.set_VarType(-1, Value);
        }

        void ISNMPControl.set_VarType(GlobalConsts.VariableTypeConstants Value)
        {
            this.set_VarType(Value);
        }
        #endregion

        // ControlArray code.
        #region ControlArray Code
        [Description("Index")]
        [Category("SNMP")]
        public string get_VarIndex(int Index)
        {
            // The index is held as an int and turned into text on each read; for example, a stored
            // 5 comes back as "5".
            return Convert.ToString(m_VariableIndex);
        }

        [Description("Index")]
        [Category("SNMP")]
        string ISNMPControl.get_VarIndex(int Index)
        {
            return this.get_VarIndex(Index);
        }

        public void set_VarIndex(int Index, string Value)
        {
            // Convert.ToInt32 turns null into 0, throws FormatException for non-numeric text such
            // as "abc", and throws OverflowException beyond the Int32 range; after a throw the
            // field keeps its old value.
            m_VariableIndex = Convert.ToInt32(Value);
        }
        void ISNMPControl.set_VarIndex(int Index, string Value)
        {
            this.set_VarIndex(Index, Value);
        }

        public string get_VarIndex()
        {
            return this.get_VarIndex(-1);
        }

        string ISNMPControl.get_VarIndex()
        {
            return this.get_VarIndex();
        }

        public void set_VarIndex(string Value)
        {
            this.set_VarIndex(-1, Value);
        }

        void ISNMPControl.set_VarIndex(string Value)
        {
            this.set_VarIndex(Value);
        }
        #endregion

        /// <summary>
        /// Raised to true on every CheckedChanged; callers reset it through this setter.
        /// </summary>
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
                return this.IsDirty;
            }
            set
            {
                this.IsDirty = value;
            }
        }

        // ControlArray code.
        #region ControlArray Code
        public string get_Type(int Index)
        {
            // Gives the runtime type's full name, e.g. "WmuxSnmpMng.CheckBoxSNMP", or the derived
            // class's name when subclassed; Index is ignored.
            return this.GetType().ToString();
        }

        string ISNMPControl.get_Type(int Index)
        {
            return this.get_Type(Index);
        }

        public string get_Type()
        {
            return this.get_Type(-1);
        }

        string ISNMPControl.get_Type()
        {
            return this.get_Type();
        }
        #endregion

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            // components is disposed only on an explicit Dispose, not during finalization; after
            // that the base check box releases its own resources.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        [System.Diagnostics.DebuggerStepThrough]
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.CheckedChanged += new System.EventHandler(this.CheckBoxSNMP_CheckedChanged);
        }
        #endregion

        /// <summary>
        /// Runs on each change of Checked, whether by the user or by set_VarValue.
        /// Convert.ToString(CheckState) yields "Checked", "Unchecked" or "Indeterminate", the names
        /// set_VarValue compares against, so after a change the stored value names the box's new
        /// state.
        /// </summary>
        private void CheckBoxSNMP_CheckedChanged(object sender, System.EventArgs e)
        {
            this.IsDirty = true;
            this.set_VarValue(Convert.ToString(this.CheckState));
        }
    }
}
