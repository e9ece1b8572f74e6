/*
 * Manages scheduled tasks. It creates, updates or applies a schedule for a named task from
 * periodic logging settings, creates the KPI schedule, and deletes the periodic logging task.
 */
using WmuxCommonCS;
using WmuxDALIntefaces.RW_Tools;

namespace WmuxDALIntefaces.Interfaces.RW_Tools
{
  public interface ITaskSchedulerHelper
  {
    void CreateScheduler(IPeriodicLoggingSettings pSettings, GlobalConsts.eTaskName taskName);
    void CreateSchedulerKpi();

    void UpdateScheduler(IPeriodicLoggingSettings pSettings, GlobalConsts.eTaskName taskName);

    void ApplyScheduler(IPeriodicLoggingSettings pSettings,
      GlobalConsts.eTaskName taskname);

    void DeletePeriodicLoggingTask();
  }
}
