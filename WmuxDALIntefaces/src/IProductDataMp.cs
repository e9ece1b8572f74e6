/*
 * Extends IProduct with Ethernet MAC, radio revision, CPU id, mobility and license flags and SFP
 * data, and makes it cloneable. Only SynceLicenseEnabled is settable.
 */
using WmuxCommonCS;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IProductDataMp : IProduct, IClonable<IProductDataMp>
	{
		string EthMacAddress { get; }
		string RadioRevision { get; }
        GlobalConsts.eCPUId CpuId { get; }
		bool IsMobilityEnabled { get; }
		bool TcLicenseEnabled { get; }
		bool SynceLicenseEnabled { get; set; }
		string SfpProperties { get; }
		bool SfpSupported { get; }
	}
}
