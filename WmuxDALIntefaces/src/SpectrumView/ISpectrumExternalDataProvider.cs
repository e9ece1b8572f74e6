/*
 * Spectrum source with settable frequency range and timeout, init, start and stop calls, and a
 * site survey mode flag.
 */
namespace WmuxDALIntefaces.SpectrumView
{
  public interface ISpectrumExternalDataProvider
  {
    int MinFrequency { get; set; }
    int MaxFrequency { get; set; }
    int SpectrumTimeOut { get; set; }
    void Init();
    void StartSpectrumProcess();
    void StopSpectrumProcess();
    bool IsSiteSurvayModeActive { get; set; }
  }
}
