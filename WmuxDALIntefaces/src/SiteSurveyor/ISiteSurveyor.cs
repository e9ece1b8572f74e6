/*
 * Site survey contract: a wizard state enum, access to the local, HBS and HSU devices, master and
 * resolution flags, GPS readings and status, monitor running time, and a throughput test over
 * channels whose per-channel results can be ranked.
 */
using System;
using System.Collections.Generic;

namespace WmuxDALIntefaces.SiteSurveyor
{
  public enum SurveyorWizardStates
  {
    InitialState,
    TputTest,
    SpectrumTest,
    StabilityTest,
    FinalState
  }

  public interface ISiteSurveyor : IDisposable
  {
    event Action OnCloseDueToDusconnection;
    event Action GpsDataUpdated;

    ILocalDevice LocalDevice { get; }
    IBtsPtp HbsDevice { get; }
    ICpe HsuDevice { get; }

    bool IsMaster { get; }
    bool IsTestInProcess { get; set; }
    bool IsHighResolution { get; }

    List<ITputChannelData> TputTestData { get; }

    string MonitorRunningTime { get; }
    double Latitude { get; }
    double Longitude { get; }
    /// <summary>
    /// Altitude is nullable, unlike latitude and longitude, so a position can exist without a
    /// height.
    /// </summary>
    double? Altitude { get; }
    Win8GpsStatuses GpsStatus { get; }

    void PerformTputTest(Action finishAct);
    /// <summary>
    /// This overload takes an explicit channel list, step and sample count. Both overloads report
    /// completion through finishAct instead of returning a result.
    /// </summary>
    void PerformTputTest(List<double> channelsList, int step, Action finishAct, int numberOnSamples);
    void StopTputTest();
    void ResetMonitorTime();

    /// <summary>
    /// The returned items are ITputChannelData, which implements IComparable, so they can be
    /// sorted.
    /// </summary>
    List<ITputChannelData> CalculateBestChannels();
  }
}
