/*
 * Order categories. Unknown comes first, so it is the enum's default value 0.
 */
namespace WmuxDALIntefaces.Fta.Data
{
  public enum OrderTypes
  {
    Unknown,
    SiteWalk,
    Commissioning,
    Any,
    PropertyValidation,
  }
}
