/*
 * Supplies the site survey view as a Caliburn.Micro Screen.
 */
using Caliburn.Micro;

namespace WmuxDALIntefaces.SiteSurveyor
{
#region ISiteSurveyorProvider
  public interface ISiteSurveyorProvider
  {
    Screen GetSiteSurveyScreen();
  }
#endregion 
}
