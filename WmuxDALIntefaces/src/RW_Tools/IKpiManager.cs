/*
 * Starts the KPI process and offers a separate cleanup call.
 */
namespace WmuxDALIntefaces.RW_Tools
{
  public interface IKpiManager
  {
    void StartKpiProcess();
    void Cleanup();
  }
}
