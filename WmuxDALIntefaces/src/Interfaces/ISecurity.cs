/*
 * Cloneable LogoFX model with an integer key that holds a security mode.
 */
using LogoFX.Data;
using static WmuxCommonCS.BLConsts;

namespace WmuxDALIntefaces.Interfaces
{
  public interface ISecurity : IModel, IModel<int>, IClonable<ISecurity>
  {
    SecurityMode SecurityMode { get; set; }
  }
}
