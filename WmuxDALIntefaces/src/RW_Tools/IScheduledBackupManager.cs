/*
 * Starts scheduled backups, exposes a finished event and offers cleanup.
 */
using System;

namespace WmuxDALIntefaces.RW_Tools
{
	public interface IScheduledBackupManager
	{
	  void StartProcess();
		event System.Action OnTaskFinished;
	  void Cleanup();
	}
}
