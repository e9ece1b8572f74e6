/*
 * Describes an SNMP variable list accessed by position, where each variable carries a name, value,
 * OID, type, index and community, read and written through get_ and set_ methods. Nearly every
 * accessor comes in two overloads, one taking an int position and one without. The indexed getters
 * carry Description and Category attributes, while IsDirty and Locate are plain properties.
 */
using System.ComponentModel;
using WmuxCommonCS;
using GlobalConsts = WmuxCommonCS.GlobalConsts;

namespace WmuxDALIntefaces
{
    public interface ISNMPControl
    {
        /// <summary>
        /// IsDirty is settable, so callers can clear the flag as well as read it.
        /// </summary>
        [Description("Is Dirty"), Category("Action")]
        bool IsDirty { get; set; }

        GlobalConsts.eCommunityType Locate { get; set; }

        /// <summary>
        /// get_Type and get_VarType differ: the first returns a string, while the second returns a
        /// VariableTypeConstants value.
        /// </summary>
        [Description("Variable.Name"), Category("SNMP")]
        string get_Type(int index);

        [Description("Variable.Name"), Category("SNMP")]
        string get_VarName(int index);

        [Description("Variable.Value"), Category("SNMP")]
        string get_VarValue(int index);

        [Description("Variable.OID"), Category("SNMP")]
        string get_VarOID(int index);

        [Description("Variable.Type"), Category("SNMP")]
        GlobalConsts.VariableTypeConstants get_VarType(int index);

        [Description("Variable.Index"), Category("SNMP")]
        string get_VarIndex(int index);

        string get_Type();
        string get_VarName();
        string get_VarOID();
        string get_VarIndex();
        string get_VarValue();
        
        void set_VarIndex(int index, string value);
        void set_VarIndex(string value);
        void set_VarName(int index, string value);
        void set_VarName(string value);
        void set_VarValue(int index, string value);
        void set_VarValue(string value);
        void set_VarOID(int index, string value);
        void set_VarOID(string value);
        void set_VarType(int Index, GlobalConsts.VariableTypeConstants value);
        void set_VarType(GlobalConsts.VariableTypeConstants value);
        void set_VarCommunity(int index, GlobalConsts.eCommunityType value);
        void set_VarCommunity(GlobalConsts.eCommunityType value);
        GlobalConsts.eCommunityType get_VarCommunity(int index);
        GlobalConsts.eCommunityType get_VarCommunity();
        GlobalConsts.VariableTypeConstants get_VarType();
    }
}
