/*
 * Exposes a sub-project type from the WmuxCommonCS constants and a WiMaxConfiguration string.
 */
using WmuxCommonCS;

namespace WmuxDALIntefaces.Interfaces
{
  public interface IGeneralCookie5K
  {
    GlobalConsts.SubProjectTypes SubProjectType { get; }
    string WiMaxConfiguration { get; }
  }
}
