using System;
using System.Diagnostics;
using System.Globalization;
using System.Reflection;
using WmuxCommonCS;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.RW_Tools;

namespace BrireNor.Helpers
{
    /// <summary>
    /// The scheduled runs of the tools program (periodic logging and backup, KPI collection) as tasks
    /// of the Windows task scheduler (schtasks.exe), each starting the program with the task's name.
    /// Where no task scheduler exists (not Windows) the calls are logged and do nothing.
    /// </summary>
    public class TaskSchedulerHelper : ITaskSchedulerHelper
    {
        private const string PeriodicLoggingTask = "PeriodicLogging";
        private const string KpiTask = "KPI";

        public void CreateScheduler(IPeriodicLoggingSettings pSettings, GlobalConsts.eTaskName taskName)
        {
            Create(taskName.ToString(), pSettings.RunBackup ? pSettings.LoggingTimeBackup : pSettings.LoggingTimeXml);
        }

        public void CreateSchedulerKpi()
        {
            Create(KpiTask, TimeSpan.Zero);
        }

        public void UpdateScheduler(IPeriodicLoggingSettings pSettings, GlobalConsts.eTaskName taskName)
        {
            Delete(taskName.ToString());
            CreateScheduler(pSettings, taskName);
        }

        /// <summary>Creates the task when the settings ask for a run, else removes it.</summary>
        public void ApplyScheduler(IPeriodicLoggingSettings pSettings, GlobalConsts.eTaskName taskname)
        {
            if (pSettings.RunLogging || pSettings.RunBackup)
            {
                UpdateScheduler(pSettings, taskname);
            }
            else
            {
                Delete(taskname.ToString());
            }
        }

        public void DeletePeriodicLoggingTask()
        {
            Delete(PeriodicLoggingTask);
        }

        private static void Create(string name, TimeSpan startTime)
        {
            string program = Assembly.GetEntryAssembly() != null ? Assembly.GetEntryAssembly().Location : string.Empty;
            string arguments = string.Format(CultureInfo.InvariantCulture, "/Create /F /SC DAILY /TN \"{0}\" /ST {1:hh\\:mm} /TR \"\\\"{2}\\\" {0}\"",
                name, startTime, program);
            RunSchtasks(arguments);
        }

        private static void Delete(string name)
        {
            RunSchtasks(string.Format("/Delete /F /TN \"{0}\"", name));
        }

        private static void RunSchtasks(string arguments)
        {
            try
            {
                using (var process = Process.Start(new ProcessStartInfo("schtasks.exe", arguments) { UseShellExecute = false, CreateNoWindow = true }))
                {
                    process.WaitForExit(30000);
                    GlobalMethods.Log("schtasks " + arguments + " exit " + process.ExitCode, false);
                }
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog("Task scheduler not available: " + ex.Message, "TaskSchedulerHelper", LogLevel.ERROR);
            }
        }
    }
}
