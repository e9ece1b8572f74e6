using WmuxCommonCS;

namespace WmuxBusinessLogic
{
    /* *
    * This enum contains the VLAN modes for IDU
    */
    public enum eIduVlanMode
    {
        /// <summary>
        /// Values 0 to 2 are set explicitly, so they stay fixed if entries are reordered.
        /// </summary>
        Undefined = 0,
        Tag = 1,
        Membership = 2,
            // 025's names.
        VLANTagging = Tag, VLANMembership = Membership, PriorityBased = Tag, NetworkMgmtBased = Membership
        }

    /* *
    * This enum contains Untagged Handle options for IDU VLAN membership
    */
    public enum eIduVlanUntaggedHandle
    {
        /// <summary>
        /// No explicit values, so these start at 0 with Undefined, and reordering changes the
        /// numbers.
        /// </summary>
        Undefined,
        Discard,
        Tag,
        LeaveUnmodified,
            // 025's names.
        DISCARD_ALL = Discard, All_TAG_UNTAG = Tag, UNMODIFIED = LeaveUnmodified, IDUVLAN_HANDLE_ADD_VLAN_TAG = Tag
        }
}
