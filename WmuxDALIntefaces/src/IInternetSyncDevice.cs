/*
 * Extends ISyncDevice with a read-only GPS antenna type.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces
{
	public interface IInternetSyncDevice:ISyncDevice
	{
		GlobalConsts.GpsAntennaTypes GpsAntennaType{get;}
	}
}
