/*
 * Reports read-only upload and download values as doubles and a registration flag.
 */
using System.ComponentModel;
using LogoFX.Data;

namespace WmuxDALIntefaces
{
	public interface IHsuResource : IModel, INotifyPropertyChanged, IHaveId<int>
	{
		double Upload{get;}
		double Download{get;}
		bool IsRegistered{get;}
	}
}
