/*
 * Cloneable LogoFX model of KPI output settings: enabled flag, an output folder, and IsDaily,
 * IsMontly and IsYearly as independent booleans, so more than one can be set.
 */
using LogoFX.Data;

namespace WmuxDALIntefaces.RW_Tools
{
  public interface IKpiSettings : IModel, IModel<int>, IClonable<IKpiSettings>
  {
    bool IsEnabled { get; set; }
    bool IsDaily { get; set; }
    bool IsMontly { get; set; }
    bool IsYearly { get; set; }
    string PathOutputFolder { get; set; }
  }
}
