/*
 * Site-survey working order: adds a spectrum test duration to the common order fields.
 */
namespace WmuxDALIntefaces.Fta.Data
{
  public interface ISiteSurveyWorkingOrder : IWorkingOrder
  {
    int SpectrumTestDuration { get; }
  }
}
