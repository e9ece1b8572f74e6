/*
 * Adds a read-only AirMacAddressInBts string to IProductDataMp.
 */
using WmuxCommonCS;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
    public interface IProductDataCpe : IProductDataMp
	{
		string AirMacAddressInBts { get; }
	}
}
