/*
 * Contract for a VLAN page presenter: dirty tracking, data refresh, read-only and provider flags,
 * error state and the site reflector.
 */
namespace WmuxBusinessLogic
{
    public interface IVlanPresentor
    {
        bool IsVlanDirty(bool isSetRequired = false);
        bool SetDirtyAttrebutes();
        void UpdateInternalData(object data);
        bool ReadOnlyMode { set; }
        bool IsErrorOnPage { get; }
        bool ProviderAvailable { set; }
        CODUSiteReflection2000 SiteReflector { set; }
    }
}
