/*
 * Supplies a fixed list of three VLAN untagged-frame handling modes, each paired with display text
 * from GlobalResource, plus two constants that name the properties holding the text and the value.
 */
using WmuxBusinessLogic;
using WmuxCommonCS;

namespace BraveRo
{
    internal class ActionPortItem
    {
        /// <summary>
        /// These strings must stay equal to the names of the DisplayValue and Mode properties, so
        /// renaming either property means updating them too.
        /// </summary>
        public const string DisplayMember = "DisplayValue";
        public const string ValueMember = "Mode";

        static private ActionPortItem[] _modeArr = null;

        static public ActionPortItem[] PortStatesList
        {
            get {
                // Each get builds a new array and overwrites the static field, so every caller
                // receives its own copy.
                _modeArr = new ActionPortItem[]{
                        new ActionPortItem{Mode = eIduVlanUntaggedHandle.DISCARD_ALL,      DisplayValue = GlobalResource.VlanMembershipDiscardAction },
                        new ActionPortItem{Mode = eIduVlanUntaggedHandle.All_TAG_UNTAG,    DisplayValue = GlobalResource.VlanMembershipTagAction},
                        new ActionPortItem{Mode = eIduVlanUntaggedHandle.UNMODIFIED,       DisplayValue = GlobalResource.VlanMembershipUnmodifyedAction } 
                    };
                return _modeArr;
            }
        }

        public eIduVlanUntaggedHandle Mode { get; private set; }

        public string DisplayValue { get; private set; }
    }
}
