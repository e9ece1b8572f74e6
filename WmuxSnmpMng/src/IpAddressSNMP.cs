/*
 * Wraps the ctlIPAddress control as an SNMP variable holder. It stores the variable's name, OID,
 * type, community, index and location, mirrors the control's text in a value field, and judges
 * dirtiness by comparing that value with a baseline. The first text the control reports becomes
 * the baseline, and set_VarValue pushes a value into the control's text. Setting IsDirty to false,
 * or calling undateInitial, moves the baseline to the current value. Accessors ignore their Index
 * argument, and the parameterless overloads pass -1.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using System.Security.Permissions;
using System.Diagnostics;
using System.Security;


using WmuxCommonCS;
using WmuxDALIntefaces;


namespace WmuxSnmpMng
{
    public class IpAddressSNMP : ctlIPAddress, ISNMPControl
    {
        /// <summary>
        /// Created in InitializeComponent and disposed in Dispose; nothing shown adds members to
        /// it.
        /// </summary>
        private IContainer components;
        private string m_VariableName = "";
        private string m_VariableValue = "";
        /// <summary>
        /// Baseline for IsDirty; while it is empty, the next text change fills it.
        /// </summary>
        private string m_InitialVariableValue = "";
        private string m_VariableOID = "";
        private GlobalConsts.eCommunityType m_VariableCommunity = GlobalConsts.eCommunityType.NULL;
        private GlobalConsts.VariableTypeConstants m_VariableType;
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.NULL;
        private int m_VariableIndex;
        private bool m_bIsDirty = false;
        /// <summary>
        /// Registers the control with the given container so that disposing the container also
        /// disposes this control.
        /// </summary>
        public IpAddressSNMP(IContainer Container) : this()
        {
            Container.Add(this);
        }

        public IpAddressSNMP()
            : base()
        {
            //This call is required by the Windows Form Designer.
            InitializeComponent();
        }

        //Component overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            // Only the disposing path releases the component container; the base then disposes the
            // control itself.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        //NOTE: The following procedure is required by the Component Designer
        //It can be modified using the Component Designer.
        //Do not modify it using the code editor.
        [DebuggerStepThrough]
        private void InitializeComponent()
        {
            components = new Container();
            base.TextChanged += new ctlIPAddress.TextChangedEventHandler(IpAddressSNMP_TextChanged);
        }

        /// <summary>
        /// Sets the baseline to the given value and clears the flag, so IsDirty reads false until
        /// the value next differs from p_VariableValue.
        /// </summary>
        public void undateInitial(string p_VariableValue)
        {
            m_InitialVariableValue = p_VariableValue;
            m_bIsDirty = false;
        }

        /// <summary>
        /// Reports the runtime type name, so a subclass reports its own name.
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
            return get_Type(-1);
        }
        string ISNMPControl.get_Type()
        {
            return get_Type();
        }

        [Description("Community"), Category("SNMP")]
        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            return m_VariableCommunity;
        }
        [Description("Community"), Category("SNMP")]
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
        /// Stores the value and pushes it into the control's text without touching the baseline, so
        /// any value other than the baseline makes IsDirty true.
        /// </summary>
        public void set_VarValue(int Index, string Value)
        {
            m_VariableValue = Value;
            base.Text = m_VariableValue;
        }
        void ISNMPControl.set_VarValue(int Index, string Value)
        {
            set_VarValue(Index, Value);
        }
        public string get_VarValue()
        {
            return get_VarValue(-1);
        }
        string ISNMPControl.get_VarValue()
        {
            return get_VarValue();
        }
        public void set_VarValue(string Value)
        {
            set_VarValue(-1, Value);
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
        /// Convert.ToInt32 throws on text that is not an integer, and nothing here catches it.
        /// </summary>
        public void set_VarIndex(int Index, string Value)
        {
            m_VariableIndex = Convert.ToInt32(Value);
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



        [Description("Is Dirty"), Category("Action")]
        public bool IsDirty
        {
            get
            {
                // Dirtiness is derived rather than stored: it is true whenever the current value
                // differs from the baseline. For example, baseline "a" with value "b" gives true,
                // and changing the value back to "a" gives false again.
                return (this.m_InitialVariableValue != this.m_VariableValue);
            }
            set
            {
                // Setting false accepts the current value as the new baseline. Setting true only
                // changes the stored flag, which the getter does not consult, so it does not make
                // IsDirty read true.
                this.m_bIsDirty = value;
                if (m_bIsDirty == false)
                    undateInitial(this.m_VariableValue);
            }
        }
        [Description("Is Dirty"), Category("Action")]
        bool ISNMPControl.IsDirty
        {
            get
            {
                return (this.IsDirty);
            }
            set
            {
                this.IsDirty = value;
            }
        }


        /// <summary>
        /// Stored only; nothing in this class reads it.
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
        /// Keeps the value field in step with whatever the control shows, including user edits.
        /// </summary>
        private void IpAddressSNMP_TextChanged(object sender, EventArgs e)
        {
            this.m_VariableValue = base.Text;
            // Only the first non-empty text becomes the baseline; an empty text leaves the
            // baseline empty, so the next text is captured instead.
            if (this.m_InitialVariableValue.Equals(""))
                this.m_InitialVariableValue = this.m_VariableValue;

        }
    }

}
