using BraveRo.Interfaces;
using WmuxBusinessLogic;
using WmuxCommonCS;
using System.Windows.Forms;

namespace BraveRo.Forms.HSS
{
    /// <summary>
    /// IHssEthernetConfigData interface.
    /// </summary>
    public interface IHssEthernetConfigData
    {
        /// <summary>
        /// Gets a value indicating whether is HSS Eth Config Enabled.
        /// </summary>
        bool IsHssEthConfigEnabled { get; }

        /// <summary>
        /// Gets Domain Name.
        /// </summary>
        string DomainName { get; }

        /// <summary>
        /// Gets Vlan Id.
        /// </summary>
        string VlanId { get; }

        /// <summary>
        /// Gets Vlan Priority.
        /// </summary>
        string VlanPriority { get; }

        /// <summary>
        /// Gets Hss Desired Sync Proto.
        /// </summary>
        GlobalConsts.HssSyncProtocols HssDesiredSyncProto { get; }

        /// <summary>
        /// Gets a value indicating whether is Error On Page.
        /// </summary>
        bool IsErrorOnPage { get; }

        /// <summary>
        /// Gets a value indicating whether is Vlan Enabled.
        /// </summary>
        bool IsVlanEnabled { get; }

        /// <summary>
        /// Update Initial Data method.
        /// </summary>
        void UpdateInitialData();
        
        /// <summary>
        /// Gets the VLAN disabled value.
        /// </summary>
        int VlanDisabledValue { get; }
    }
}
