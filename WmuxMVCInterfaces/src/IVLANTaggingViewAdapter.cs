/*
 * Contract the VLAN view calls to fetch or apply settings, and to query dirty flags, per-port
 * support and whether a management VLAN is configured.
 */
namespace WmuxMVCInterfaces
{
    public interface IVLANTaggingViewAdapter
    {
        void GetVLANTaggingData();
        void SetVLANTaggingData();
        bool IsManagementVLANConfigured { get; }
        bool IsDirtyIngressMode { get;  }
        bool IsDirtyEgressMode { get;  }
        bool IsDirtyData { get;  }
        bool LAN1Supported { get; }
        bool LAN2Supported { get; }
        bool SFPSupported { get; }
    }
}
