namespace WmuxDALIntefaces.RW_Tools
{
  /// <summary>
  /// KPI values for the last hour.
  /// </summary>
  public interface IKpiData
  {
    int LastHourAvailabilityPrecent { get; set; }   // The percent of time the node was available
    int LastHourQualityPrecent { get; set; }    //It is the combination of best possible throughput and latency
    int LastHourIntegrity { get; set; }         //Represents the number of original bytes, at the higher layers, delivered to the user over the network equals the number of total bytes sent. Their equation is Integrity = 100 - 100 * (OutOfSequenceRatio + ErrorRation)
  }
}
