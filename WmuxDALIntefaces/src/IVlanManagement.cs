/*
 * Clonable contract holding one VLAN id and its priority.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IVlanManagement : IModel, IHaveId<int>, IClonable<IVlanManagement>
    {
        int VlanId { get; set; }

        int VlanPriorityId { get; set; }
    }
}
