/*
 * Working order kinds. SiteWalk comes first, so the default value 0 is SiteWalk and not an unknown
 * kind.
 */
namespace WmuxDALIntefaces.Fta.Data
{
  public enum WorkingOrderType
  {
    SiteWalk,
    Commissioning,
    Any,
    Log
  }
}
