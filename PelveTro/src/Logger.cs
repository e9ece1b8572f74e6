/*
 * Defines an immutable pair of severity and message, and a logger that serves both the
 * System.ILogger and the Caliburn.Micro ILog contracts. Each of its Info, Warn and Error methods
 * only invokes LogsCleanUp and does not read its arguments.
 */
using System;
using Caliburn.Micro;
using ILog = Caliburn.Micro.ILog;

namespace PelveTro
{
	public class LogMessage
	{
		private readonly LogSeverity _severity;
		private readonly string _message;

		public LogMessage(LogSeverity severity, string message)
		{
			_severity = severity;
			_message = message;
		}

		public LogSeverity Severity
		{
			get { return _severity; }
		}

		public string Message
		{
			get { return _message; }
		}



	}

	public class Logger : System.ILogger, ILog
	{
	    private readonly Type _type;

		public Logger(Type type)
		{
			_type = type;
		}

		private void LogsCleanUp()
		{
		}

		public void Info(string format, params object[] args)
		{
			LogsCleanUp();
		}

		public void Warn(string format, params object[] args)
		{
			LogsCleanUp();
		}

		public void Error(Exception exception)
		{
			LogsCleanUp();
		}
	}
}
