// Missing piece of the project, written from its caller (CODULinkManager2000.InternalData/.QosVlanAndHss.cs): MIB attribute names shared by the ODU link managers, for CODULinkManager2000.
// Values are the names of WmuxSnmpMng/Files/Mib.txt, the same as the managers' own constants.
namespace WmuxBusinessLogic
{
    public static class CODULinkConstants
    {
        public const string ATTR_ODU_ETH_GBESUPPORTED = "winlink1000OduEthernetGbeSupported";
        public const string ATTR_ODU_QOS_DIFFSERV = "winlink1000OduSrvConfDiffservQGroups";
        public const string ATTR_ODU_QOS_MIR = "winlink1000OduSrvConfQueMir";
        public const string ATTR_ODU_QOS_VLAN = "winlink1000OduSrvConfVlanQGroups";
        public const string ATTR_ODU_QOS_WEIGHT = "winlink1000OduSrvConfQueWeight";
        public const string ATTR_VLAN_TAGGING_EGRESS_MODE = "winlink1000IduAdmVlanEgressMode";
        public const string ATTR_VLAN_TAGGING_INGRESS_MODE = "winlink1000IduAdmVlanIngressMode";
    }
}
