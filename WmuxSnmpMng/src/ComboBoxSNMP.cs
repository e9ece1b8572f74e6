/*
 * Binds a Windows Forms combo box to one SNMP variable. It stores the variable's name, OID, type,
 * community, index, location and current value, and maps that value to and from the list
 * selection. set_VarValue turns an incoming value into a SelectedIndex, and the
 * SelectedIndexChanged handler turns a selection back into the stored value, so each can trigger
 * the other. Values that match no item raise NotFounded with the raw value, and exceptions in
 * either direction are logged through ErrorLogger rather than thrown. Every accessor ignores its
 * Index argument, and the parameterless overloads pass -1.
 */
using System;
using System.Windows.Forms;
using System.ComponentModel;
using WmuxCommonCS;
using WmuxDALIntefaces;

namespace WmuxSnmpMng
{
    /// <summary>
    /// ComboBox with SNMP variable abilities
    /// </summary>
    public class ComboBoxSNMP : ComboBox, ISNMPControl
    {
        /// <summary>
        /// Raised with the raw value when set_VarValue cannot match it to an item, or when a
        /// frequency value is not numeric.
        /// </summary>
        public delegate void NotFoundedEventHandler(string value);
        public event NotFoundedEventHandler NotFounded;

        /// <summary>
        /// Set true on every selection change, whether the user picked an item or set_VarValue
        /// selected one; only the IsDirty setter clears it.
        /// </summary>
        private bool m_bIsDirty = false;
        private string m_VariableName = "";
        /// <summary>
        /// Starts null, not empty; Convert.ToInt32 in the selection handler reads null as 0.
        /// </summary>
        private string m_VariableValue;
        private string m_VariableOID = "";
        private GlobalConsts.eCommunityType m_VariableCommunity = GlobalConsts.eCommunityType.NULL;
        private GlobalConsts.VariableTypeConstants m_VariableType;
        private GlobalConsts.eCommunityType m_Location = GlobalConsts.eCommunityType.NULL;
        private int m_VariableIndex;
        /// <summary>
        /// When true, set_VarValue first tries a numeric value as a direct item position, and the
        /// selection handler writes non-numeric selections back as values.
        /// </summary>
        private bool m_bSearchByItem = false;
        public ComboBoxSNMP()
            : base()
        {
            // Subscribed here so that every selection change flows back into the stored value.
            this.SelectedIndexChanged += new EventHandler(ComboBoxSNMP_SelectedIndexChanged);
        }

        /// <summary>
        /// Returns the stored index as a decimal string; the Index argument is not used.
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
        /// Convert.ToInt32 throws on text that is not an integer and nothing here catches it, so
        /// the stored index is left unchanged in that case.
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
        /// Chooses one of three mappings by variable name. The value is stored before any
        /// SelectedIndex change, so the selection handler that fires during the change already
        /// reads the new value.
        /// </summary>
        public void set_VarValue(int Index, string Value)
        {
            try
            {
                int nIndex = 0;
                // This early return also ends the round trip when the selection handler feeds an
                // equal value back in.
                if (m_VariableValue == Value)
                    return;

                m_VariableValue = Value;

                switch (get_VarName())
                {
                    case "winlink1000OduAirFreq":
                    case "winlink1000OduAirCurrentFreq":
                        // With Index 0 the value is only stored and the selection is left alone;
                        // the parameterless overload passes -1, so it does select.
                        if (Index == 0)
                            return;
                        if (!GlobalMethods.IsNumeric(Value))
                        {
                            if (NotFounded != null)
                                NotFounded(Value);
                        }
                        else
                        {
                            // Values above 1000 are divided by 1000, and both paths match item
                            // text with three decimals. For example "5800" gives "5.800", "5.8"
                            // also gives "5.800", and "500" gives "500.000".
                            if (Convert.ToDouble(Value) > 1000d)
                                nIndex = FindStringExact(string.Format("{0:0.000}", Convert.ToDouble(Value) / 1000d));
                            else
                                nIndex = FindStringExact(string.Format("{0:0.000}", Convert.ToDouble(Value)));
                            // A miss gives -1, which clears the selection before NotFounded is
                            // raised.
                            if (this.SelectedIndex != nIndex)
                                this.SelectedIndex = nIndex;
                            if ((nIndex == -1) && (NotFounded != null))
                                NotFounded(Value);
                        }
                        break;
                    case "winlink1000IduSrvServices":
                        // Reads back the value just stored. Text that is not an integer throws and
                        // lands in the catch below, so the value is kept but the selection is
                        // unchanged.
                        switch (Convert.ToInt32(get_VarValue()))
                        {
                            case -1:
                                this.SelectedIndex = -1;
                                break;
                            case ((int)GlobalConsts.Trunks.None):
                                this.SelectedIndex = 0;
                                break;
                            case ((int)GlobalConsts.Trunks.t1):
                                this.SelectedIndex = 1;
                                break;
                            case ((int)GlobalConsts.Trunks.t2):
                                this.SelectedIndex = 2;
                                break;
                            case ((int)GlobalConsts.Trunks.t3):
                                this.SelectedIndex = 3;
                                break;
                            case ((int)GlobalConsts.Trunks.t4):
                                // t4 always selects the last item, however many items there are; a
                                // code not listed here leaves the selection as it was.
                                this.SelectedIndex = Items.Count - 1;
                                break;
                        }
                        break;
                    default:
                        // Text values are matched against item text exactly; a miss clears the
                        // selection and raises NotFounded.
                        if (!GlobalMethods.IsNumeric(Value))
                        {
                            nIndex = FindStringExact(Value);
                            m_VariableValue = Value;
                            if (nIndex != -1)
                                this.SelectedIndex = nIndex;
                            else
                            {
                                this.SelectedIndex = -1;
                                if (NotFounded != null)
                                    NotFounded(Value);

                            }
                        }
                        else
                        {
                            // With SearchByItem set, the number is first used as a position; an
                            // out-of-range number throws here and is caught below, so the text
                            // match is never tried.
                            if (m_bSearchByItem)
                                this.SelectedIndex = Convert.ToInt32(Value);

                            // An item equal to the value string takes priority over using the
                            // number as a position. For example, with items "0","5","10", the
                            // value "5" selects position 1, not position 5.
                            if (this.Items.IndexOf(Value) != -1)
                                this.SelectedIndex = this.Items.IndexOf(Value);
                            else if (GlobalMethods.IsNumeric(Value))
                            {
                                // Otherwise the number is used as a position if it is below
                                // Items.Count. NotFounded fires only if nothing is selected
                                // afterwards, so an earlier selection that stays in place
                                // suppresses it.
                                if (this.Items.Count > Convert.ToInt32(Value))
                                    this.SelectedIndex = Convert.ToInt32(Value);
                                if ((this.SelectedIndex == -1) && (NotFounded != null))
                                    NotFounded(Value);
                            }
                        }
                        break;
                }

            }
            catch (Exception Exc)
            {
                // Every exception, including conversion failures, is logged and swallowed, so
                // callers get no signal beyond NotFounded.
                ErrorLogger.addToLog(Exc.StackTrace, Exc.Message);
            }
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

        public GlobalConsts.eCommunityType get_VarCommunity(int Index)
        {
            return m_VariableCommunity;
        }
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

        /// <summary>
        /// Runs on every selection change, including changes made by set_VarValue. Numeric display
        /// text becomes the value itself; otherwise, with SearchByItem, the services list maps
        /// positions back to trunk codes and any other variable stores the selected position
        /// through set_VarValue.
        /// </summary>
        private void ComboBoxSNMP_SelectedIndexChanged(object sender, EventArgs e)
        {
            try
            {
                this.IsDirty = true;
                // When the displayed text is numeric and differs from the stored value,
                // set_VarValue takes it, so the stored value then holds the item text rather than
                // the string first passed in.
                if (GlobalMethods.IsNumeric(this.Text))
                {
                    if (this.get_VarValue() != this.Text)
                        this.set_VarValue(this.Text);
                }
                else if (this.m_bSearchByItem)
                {
                    // Reached only with SearchByItem on and non-numeric text; this is the inverse
                    // of the trunk mapping in set_VarValue.
                    if (this.get_VarName() == "winlink1000IduSrvServices")
                    {
                        switch (this.SelectedIndex)
                        {
                            case -1:
                                break;
                            case 0:
                                // Writes the field directly, bypassing set_VarValue, so the
                                // selection is not driven again.
                                this.m_VariableValue = Convert.ToInt32(GlobalConsts.Trunks.None).ToString();
                                break;
                            case 1:
                                this.m_VariableValue = Convert.ToInt32(GlobalConsts.Trunks.t1).ToString();
                                break;
                            case 2:
                                this.m_VariableValue = Convert.ToInt32(GlobalConsts.Trunks.t2).ToString();
                                break;
                            case 3:
                                // With exactly four items, position 3 is the last item and means
                                // t4, matching set_VarValue, which puts t4 on the last item; with
                                // more items, position 3 means t3.
                                if (this.Items.Count - 1 == 3)
                                    this.m_VariableValue = Convert.ToInt32(GlobalConsts.Trunks.t4).ToString();
                                else
                                    this.m_VariableValue = Convert.ToInt32(GlobalConsts.Trunks.t3).ToString();
                                break;
                            case 4:
                                this.m_VariableValue = Convert.ToInt32(GlobalConsts.Trunks.t4).ToString();
                                break;
                            default:
                                // Positions above 4 take their code from
                                // TrunksNbr2BitMaskConvertion of the last position, whichever
                                // position was picked.
                                this.m_VariableValue = Convert.ToInt32(GlobalMethods.TrunksNbr2BitMaskConvertion(this.Items.Count - 1)).ToString();
                                break;
                        }
                    }
                    else
                        if (Convert.ToInt32(this.get_VarValue()) != this.SelectedIndex)
                            this.set_VarValue(this.SelectedIndex.ToString());
                }

            }
            catch (Exception Exc)
            {
                ErrorLogger.addToLog(Exc.StackTrace, Exc.Message);
            }
        }

        /// <summary>
        /// Read by the numeric branch of set_VarValue and by the selection handler, so switching it
        /// changes both directions of the mapping.
        /// </summary>
        public bool SearchByItem
        {
            get
            {
                return this.m_bSearchByItem;
            }
            set
            {
                this.m_bSearchByItem = value;
            }
        }
    }
}
