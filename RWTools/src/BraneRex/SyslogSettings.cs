/*
 * A serializable model for syslog settings: an enable flag, a server address and a port. Each
 * setter stores the value, then raises a property-change notification through the base model.
 */
using System;
using LogoFX.Data;
using System.Linq.Expressions;
using WmuxDALIntefaces.RW_Tools;

namespace BraneRex
{
	[Serializable]
	public class SyslogSettings : Model, ISyslogSettings
	{
		#region Feilds

		private bool _enableSyslogging;
		private String _serverIp;
		private int _port;
		#endregion

		#region Properties

		public int Port
		{
			get
			{
				return _port;
			}
			set
			{
				// No comparison is made, so a notification is raised even when the value is
				// unchanged.
				_port = value;
				NotifyOfPropertyChange(() => Port);
			}
		}
		public String ServerIp
		{
			get
			{
				return _serverIp;
			}
			set
			{
				_serverIp = value;
				NotifyOfPropertyChange(() => ServerIp);
			}
		}
		public bool EnableSyslogging
		{
			get
			{
				return _enableSyslogging;
			}
			set
			{
				_enableSyslogging = value;
				NotifyOfPropertyChange(() => EnableSyslogging);
			}
		}
		#endregion
	}
}
