/*
 * Extends IUtilizationElement with device utilization data, current allocation entries and
 * separate up and down allocation history lists. Each direction also has a flag saying whether its
 * allocation was updated.
 */
using System.ComponentModel;
using System.Collections.Generic;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
	public interface IHsuUtilizationElement : IUtilizationElement, IModel, INotifyPropertyChanged, IHaveId<int>
	{
		IUtilizationDeviceData UtilizationDeviceData { get; }
        List<IAiuAllocationData> Allocation { get; }
        List<IAiuAllocationHistoryChart> AllocationHistoryUp { get; }
        List<IAiuAllocationHistoryChart> AllocationHistoryDown { get; }
        bool UpdatedAllocationUp { get; }
        bool UpdatedAllocationDown { get; }
	}
}
