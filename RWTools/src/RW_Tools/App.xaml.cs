/*
 * Runs the tool's startup: it parses the command line, sets product branding from the Windows
 * Registry, and then either hands the launch request to an instance that is already running or
 * starts its own shell. Startup is refused with a warning when the branding, the parse or the
 * feature name is missing. The "mng" feature starts a manager and exits at once. Other features
 * may build StarterParams and send them over a local Thrift socket; if another instance answers,
 * this process shuts down after a warning. Otherwise the shell bootstrapper resource is loaded and
 * the parsed values are stored before normal WPF startup.
 */
using System;
using System.Linq;
using System.Windows;
using Caliburn.Micro;
using Thrift.Protocol;
using Thrift.Server;
using Thrift.Transport;
using System.Diagnostics;
using NmsToolsComm.Thrift;
using RW_Tools.Helpers;
using WmuxCommonCS;
using WmuxDALIntefaces;
using WmuxDALIntefaces.Interfaces.RW_Tools;
using WmuxDALIntefaces.Interfaces.BraneRex;
using BraneRex;
using BraveRo.Dialogs.ViewModels;
using Application = System.Windows.Application;
using MessageBoxImage = System.Windows.MessageBoxImage;

namespace RW_Tools
{
	/// <summary>
	/// Interaction logic for App.xaml
	/// </summary>
	public partial class App : Application
	{
		/// <summary>
		/// Set only when startup reaches the shell, so it stays null in every early-exit path.
		/// </summary>
		public ApiParams ApiParams { get; private set; }
		public bool UseDeviceCredentials { get; private set; }

		public App()
		{
			InitializeComponent();

		}


		/// <summary>
		/// A feature not named in the switch leaves starterParams null, so no handoff is tried and
		/// this process opens its own shell.
		/// </summary>
		protected override void OnStartup(StartupEventArgs e)
		{
			ParsedCmdLineParams parsedCmdLineParams;
			var wasParseSucceeded = AppInitHelperV2.TryParseCommandArgs(out parsedCmdLineParams, e);
			var apiParams = parsedCmdLineParams.ApiParamsParsed;
			// SetOemAttrebutes comes first in the condition, so the branding globals are set
			// before any other check, even when the parse has failed.
			if (!SetOemAttrebutes() || !wasParseSucceeded || string.IsNullOrEmpty(apiParams.Feature))
			{

				var appName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name;
				// The parser's own error is preferred; the generic stand-alone message is used
				// only when it gave none.
				var errMessage = string.IsNullOrEmpty(parsedCmdLineParams.ErrorMessage) ? GlobalResource.modApplicationMsg_StandAloneApp : parsedCmdLineParams.ErrorMessage;

				// The returned resource is discarded; only the lookup matters, and it is done
				// before the message box here and before base.OnStartup below.
				FindResource("ShellBootstrapper");
				MessageBoxViewModel.Show(errMessage, appName,  MessageBoxButton.OK, MessageBoxImage.Warning);
				Current.Shutdown();
				return;
			}
            
			// The logger is created with the company name that SetOemAttrebutes has just set.
			ErrorLogger.CreateErrorLogger(GlobalConsts.WmuxCompany, "ToolsManager");
			var feature = apiParams.Feature;

			StarterParams starterParams = null;
			switch (feature)
			{
				case "mng":

					// The manager is started from this process, which then exits without opening a
					// window.
					LauncherHelper.RunManagerNew(apiParams);
					Current.Shutdown();
					return;
				case "backup":

					// Backup and periodicBackup carry only the version and feature, with no call
					// to CreateStarterParams.
					starterParams = new StarterParams()
					{
						Version = apiParams.Version,
						Feature = apiParams.Feature,
					};
					break;
				case "swu":
				case "bulkBackup":
					if (!AppInitHelperV2.CreateStarterParams(apiParams, out starterParams))
					{
						ErrorLogger.addToLog("failed to create parameters for app", "OnStartup", LogLevel.Error);
						Current.Shutdown();
						return;
					}
					break;
				case "periodicBackup":
					starterParams = new StarterParams()
					{
						Version = apiParams.Version,
						Feature = apiParams.Feature,
					};
					break;
				case "restore":
					if (!AppInitHelperV2.CreateStarterParams(apiParams, out starterParams))
					{
						ErrorLogger.addToLog("failed to create parameters for app", "OnStartup", LogLevel.Error);
						Current.Shutdown();
						return;
					}
					break;
			}

			// A true result means another instance took the request, so this process ends.
			if (starterParams != null && TryToPassParamsToAnotherInstance(starterParams))
			{
				Current.Shutdown();
				return;
			}
	
			FindResource("ShellBootstrapper");
			ApiParams = apiParams;
			UseDeviceCredentials = parsedCmdLineParams.ShowDeviceCredentials;
			base.OnStartup(e);
		}

		/// <summary>
		/// Returns true once the socket to the local port opens, and false when opening throws. The
		/// finally block shows the "Already running" warning only after the transport reported
		/// open, even if ShowApplication threw.
		/// </summary>
		private bool TryToPassParamsToAnotherInstance(StarterParams starterParams)
		{
			TTransport transport = new TSocket("localhost", BraneRex.Shell.ViewModels.ShellViewModel.SERVER_PORT);
			var client = new ToolsActService.Client(new TBinaryProtocol(transport));
			var createWindow = true;
			try
			{
				transport.Open();
				if (transport.IsOpen)
				{
					createWindow = false;
					// The running instance takes the launch request (ShellViewModel.ShowApplication).
					client.ShowApplication(starterParams);
				}

				try
				{
					// Close errors are traced and ignored, so the handoff still counts as done.
					transport.Flush();
					transport.Close();
				}
				catch (Exception e)
				{
					Trace.WriteLine("Failed to close proxy: " + e.Message);
				}
				return true;

			}
			catch (System.Net.Sockets.SocketException e)
			{
				Trace.WriteLine(e.Message);
				transport.Close();
				return false;
			}
			catch (Exception e)
			{
				Trace.WriteLine(e.Message);
				transport.Close();

				return false;
			}
			finally
			{
				if (createWindow == false)
				{
					var appName = System.Reflection.Assembly.GetExecutingAssembly().GetName().Name;
					MessageBox.Show("Already running. Please close and try again. ",appName, MessageBoxButton.OK, MessageBoxImage.Warning);
				}
			}
		}

		/// <summary>
		/// Set Product Fields
		/// </summary>
		/// <returns>true when the product name read from the Windows Registry is a known one</returns>
		private bool SetOemAttrebutes()
		{
			var getEmsNameFromRegistry = GlobalMethods.GetProductNameFromRegistry();
			if (string.IsNullOrEmpty(getEmsNameFromRegistry))
			{
				return false;
			}

			switch (getEmsNameFromRegistry.ToUpper())
			{
				case "RENRELOR":
				{
					GlobalConsts.SeltaVelName = "RENRELOR Manager";
					GlobalConsts.SeltaVel = GlobalConsts.SeltaVelName;
					GlobalConsts.WmuxCompany = "RENRELOR";
					GlobalConsts.WmuxOEMName = "RENRELOR";
					GlobalConsts.WmuxProductName = "RENRELOR";
					GlobalConsts.MIBObjectName = "RENRELOR-MIB-WINLINK1000";
					break;
				}
				case "RAD":
				{
					GlobalConsts.SeltaVelName = "AirMux Manager";
					GlobalConsts.SeltaVel = GlobalConsts.SeltaVelName;
					GlobalConsts.WmuxCompany = "Northwind Networks";
					GlobalConsts.WmuxOEMName = "RAD";
					GlobalConsts.WmuxProductName = "AirMux";
					GlobalConsts.MIBObjectName = "RENRELOR-MIB-WINLINK1000";
					break;
				}
				case "TALSANIA":
				{
					GlobalConsts.SeltaVelName = "Link Manager";
					GlobalConsts.SeltaVel = GlobalConsts.SeltaVelName;
					GlobalConsts.WmuxCompany = "TALSANIA";
					GlobalConsts.WmuxOEMName = "TALSANIA";
					GlobalConsts.WmuxProductName = "Link";
					GlobalConsts.MIBObjectName = "WI-LINKS-MIB-TALSANIA";
					break;
				}
				default:
				{
					return false;
				}
			}

			return true;
		}

		/// <summary>
		/// A missing key or value, or any registry error, yields an empty string. A missing OEM
		/// value makes ToString throw, which is caught here.
		/// </summary>
		private string GetOemName()
		{
			try
			{
				var folderNode = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", false).OpenSubKey("ToolsManager", false);
				if (folderNode == null)
				{
					return string.Empty;
				}

				var valArray = folderNode.GetValue("OEM").ToString();
				if (string.IsNullOrEmpty(valArray))
				{
					return string.Empty;
				}
				return valArray;
			}
			catch (Exception ex)
			{
				Trace.WriteLine("Could not find OEM value via registry due to: " + ex.Message);
				return string.Empty;
			}
		}
	}
}
