/*
 * Shows an About dialog, or a timed splash screen, for a named product. The constructor picks a
 * logo and link from the product name, then lets application settings override both; the Load
 * handler writes the title, version and build. Splash shows the form without its border controls
 * and starts a timer whose ticks fade the form out and then close it, and FadeOut shortens that
 * timer to speed up the fade. Handlers are wired at the end of construction and unwired in
 * Dispose.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using Microsoft.Win32;
using System.IO;
using WmuxCommonCS;


namespace BraveRo
{

	//Create the WmxAbout form as a modal dialog
	public class frmAbout : System.Windows.Forms.Form
	{

		#region Registry Constants and API Declarations

		const int READ_CONTROL = 0x20000;		// Part of registry_all_access
		const short KEY_QUERY_VALUE = 0x1;		// Part of registry_all_access
		const short KEY_SET_VALUE = 0x2;		// Part of registry_all_access
		const short KEY_CREATE_SUB_KEY = 0x4;		// Part of registry_all_access
		const short KEY_ENUMERATE_SUB_KEYS = 0x8;		// Part of registry_all_access
		const short KEY_NOTIFY = 0x10;		// Part of registry_all_access
		const short KEY_CREATE_LINK = 0x20;		// Part of registry_all_access
		const double KEY_ALL_ACCESS = 0xf003f;

		const int HKEY_LOCAL_MACHINE = unchecked((int)0x80000002);

		const short ERROR_SUCCESS = 0;
		const short REG_SZ = 1;			// Unicode nul terminated string
		const short REG_DWORD = 4;			// 32-bit number

		/// <summary>
		/// Key and value names read by GetMsinfo32Path: first the PATH value under the MSINFO key,
		/// then the folder under the Shared Tools Location key.
		/// </summary>
		const string gREGKEYSYSINFOLOC = @"SOFTWARE\Microsoft\Shared Tools Location";
		const string gREGVALSYSINFOLOC = "MSINFO";
		const string gREGKEYSYSINFO = @"SOFTWARE\Microsoft\Shared Tools\MSINFO";
		const string gREGVALSYSINFO = "PATH";

		[DllImport("advapi32", EntryPoint = "RegOpenKeyExA")]
		static extern int RegOpenKeyEx(int hKey, string lpSubKey, int ulOptions, int samDesired, ref int phkResult);

		[DllImport("advapi32", EntryPoint = "RegQueryValueExA")]
		static extern int RegQueryValueEx(int hKey, string lpValueName, int lpReserved, ref int lpType, string lpData, ref int lpcbData);


		[DllImport("advapi32")]
		static extern int RegCloseKey(int hKey);
		#endregion
		/// <summary>
		/// Product name given by the caller; it selects the built-in logo and link text and ends
		/// the window title.
		/// </summary>
		string SeltaVelName;

		/// <summary>
		/// Stored here and copied to the labels by the Load handler.
		/// </summary>
		string m_Version;
		string m_Build;

		/// <summary>
		/// Settings are applied after SetLogo, so a logo file that exists, or a non-empty URL,
		/// replaces the built-in choice. A failure in either of those two steps reports its own
		/// error number, and the other step still runs. Any other failure, such as in culture setup
		/// or the settings lookup, falls back to SetLogo alone and skips AddEvents.
		/// </summary>
		public frmAbout(string ManagerName, string Version, string Build)
		{
			SeltaVelName = ManagerName;

			m_Version = Version;
			m_Build = Build;

			InitializeComponent();
			try
			{
				BraveRo.UIMethods.ApplyCultureToForm(this);

				SetLogo(SeltaVelName);
				CAppSettings appSettings = CAppSettings.GetInstance(GlobalConsts.SeltaVelName, GlobalConsts.WmuxCompany);
				if (appSettings != null)
				{
					try
					{
						string logoPath = appSettings.logoPath;
						if (System.IO.File.Exists(logoPath))
							this.BackgroundImage = new Bitmap(logoPath);
					}
					catch
					{
						appSettings.promptInfoFileError(GlobalConsts.eErrorsNumbers.IMAGE_NOT_FOUND);
					}

					try
					{
						string urlInfo = appSettings.URL;
						// An empty URL keeps the link text that SetLogo chose.
						if (!urlInfo.Equals(""))
							lblLink.Text = urlInfo;
					}
					catch
					{
						appSettings.promptInfoFileError(GlobalConsts.eErrorsNumbers.URL_INFO_NOT_FOUND);
					}
				}

				AddEvents();
			}
			catch
			{
				SetLogo(SeltaVelName);
			}
		}

		/// <summary>
		/// Picks the logo resource and link text by exact, case-sensitive match on the product
		/// name. An unknown name hides the link and leaves the background image unchanged.
		/// Exceptions are logged, not thrown.
		/// </summary>
		private void SetLogo(string SeltaVelName)
		{
			try
			{

				switch (SeltaVelName)
				{
					case "Wireless Manager":
						lblLink.Text = "";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.MRLLogom;
						break;
					case "Link Manager":
						lblLink.Text = "";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.NoNameLogom;
						break;
					case "AirMux Manager":
						lblLink.Text = "www.vendor-a.example";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.RadLogom;
						break;
					case "RENRELOR Manager":
						lblLink.Text = "www.vendor-b.example";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.RenreLorLogom;
						break;
					case "FibeAir Manager":
						lblLink.Text = "www.partner-c.example";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.CeraLogom;
						break;
					case "Minotra Wireless Bridge 7530 Manager":
						lblLink.Text = "www.partner-d.example";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.MinotraLogom;
						break;
					case "LE3x00 Manager":
						lblLink.Text = "www.partner-e.example";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.LE3000;
						break;
					case "VillageLink Manager":
						lblLink.Text = "www.partner-f.example";
						this.BackgroundImage = global::WmuxCommonCS.Properties.Resources.VillageLinkLogom;
						break;
					default:
						lblLink.Visible = false;
						break;
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}

		}

		/// <summary>
		/// Handlers are unwired before the container disposes the timer and tooltip it owns.
		/// </summary>
		protected override void Dispose(bool Disposing)
		{
			if (Disposing)
			{
				RemoveEvents();
				if ((components != null))
				{
					components.Dispose();
				}
			}
			base.Dispose(Disposing);
		}

		private System.ComponentModel.IContainer components;

		public System.Windows.Forms.ToolTip ToolTip1;
		public System.Windows.Forms.Button cmdOK;
		internal System.Windows.Forms.Label lblVersion;
		internal System.Windows.Forms.Timer tmrSplash;
		internal System.Windows.Forms.LinkLabel lblLink;
		internal System.Windows.Forms.Label lblBuild;

		#region Windows Form Designer generated code
		[System.Diagnostics.DebuggerStepThrough()]
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmAbout));
			this.ToolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.cmdOK = new System.Windows.Forms.Button();
			this.lblVersion = new System.Windows.Forms.Label();
			this.tmrSplash = new System.Windows.Forms.Timer(this.components);
			this.lblBuild = new System.Windows.Forms.Label();
			this.lblLink = new System.Windows.Forms.LinkLabel();
			this.SuspendLayout();
			// 
			// cmdOK
			// 
			this.cmdOK.BackColor = System.Drawing.SystemColors.Control;
			this.cmdOK.Cursor = System.Windows.Forms.Cursors.Default;
			this.cmdOK.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.cmdOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText;
			this.cmdOK.Location = new System.Drawing.Point(310, 183);
			this.cmdOK.Name = "cmdOK";
			this.cmdOK.Size = new System.Drawing.Size(96, 24);
			this.cmdOK.TabIndex = 0;
			this.cmdOK.Tag = "genTxt_btnOk";
			this.cmdOK.Text = "&OK";
			this.cmdOK.UseVisualStyleBackColor = false;
			// 
			// lblVersion
			// 
			this.lblVersion.AutoSize = true;
			this.lblVersion.BackColor = System.Drawing.Color.Transparent;
			this.lblVersion.Font = new System.Drawing.Font("Microsoft Sans Serif", 9.75F, System.Drawing.FontStyle.Bold);
			this.lblVersion.ForeColor = System.Drawing.SystemColors.GrayText;
			this.lblVersion.Location = new System.Drawing.Point(98, 139);
			this.lblVersion.Name = "lblVersion";
			this.lblVersion.Size = new System.Drawing.Size(59, 16);
			this.lblVersion.TabIndex = 14;
			this.lblVersion.Tag = "frmAboutTxt_lblVersion";
			this.lblVersion.Text = "version";
			// 
			// tmrSplash
			// 
			this.tmrSplash.Interval = 10000;
			this.tmrSplash.Tick += new System.EventHandler(this.tmrSplash_Tick);
			// 
			// lblBuild
			// 
			this.lblBuild.AutoSize = true;
			this.lblBuild.BackColor = System.Drawing.Color.Transparent;
			this.lblBuild.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F);
			this.lblBuild.ForeColor = System.Drawing.SystemColors.GrayText;
			this.lblBuild.Location = new System.Drawing.Point(210, 138);
			this.lblBuild.Name = "lblBuild";
			this.lblBuild.Size = new System.Drawing.Size(38, 15);
			this.lblBuild.TabIndex = 22;
			this.lblBuild.Tag = "frmAboutTxt_lblBuild";
			this.lblBuild.Text = "(build";
			// 
			// lblLink
			// 
			this.lblLink.AutoSize = true;
			this.lblLink.BackColor = System.Drawing.Color.Transparent;
			this.lblLink.FlatStyle = System.Windows.Forms.FlatStyle.System;
			this.lblLink.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
			this.lblLink.LinkBehavior = System.Windows.Forms.LinkBehavior.HoverUnderline;
			this.lblLink.LinkColor = System.Drawing.SystemColors.Highlight;
			this.lblLink.Location = new System.Drawing.Point(100, 160);
			this.lblLink.Name = "lblLink";
			this.lblLink.Size = new System.Drawing.Size(0, 13);
			this.lblLink.TabIndex = 25;
			// 
			// frmAbout
			// 
			this.AcceptButton = this.cmdOK;
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
			this.BackColor = System.Drawing.Color.White;
			this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
			this.CancelButton = this.cmdOK;
			this.ClientSize = new System.Drawing.Size(418, 219);

			this.Controls.Add(this.lblLink);
			this.Controls.Add(this.lblBuild);
			this.Controls.Add(this.lblVersion);
			this.Controls.Add(this.cmdOK);
			this.Cursor = System.Windows.Forms.Cursors.Default;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
			this.Location = new System.Drawing.Point(156, 129);
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "frmAbout";
			this.ShowInTaskbar = false;
			this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
			this.Tag = "frmAboutTitle";
			this.Text = "About MyApp";
			this.Load += new System.EventHandler(this.frmAbout_Load);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		#region Events

		/// <summary>
		/// Starts the system information tool only when GetMsinfo32Path finds an existing
		/// executable; errors are logged and the dialog stays open.
		/// </summary>
		private void cmdSysInfo_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				string strPath = string.Empty;
				if (GetMsinfo32Path(ref strPath))
				{
					StartSysInfo(strPath);
				}
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		private void cmdOk_Click(System.Object eventSender, System.EventArgs eventArgs)
		{
			try
			{
				this.Close();
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Runs when the form is first shown, after the constructor has stored the texts, so the
		/// resource title, version and build replace the designer placeholders.
		/// </summary>
		private void frmAbout_Load(System.Object eventSender, System.EventArgs eventArgs)
		{
			this.Text = WmuxCommonCS.GlobalResource.frmAboutMsg_About + " " + SeltaVelName;
			lblVersion.Text = m_Version + " ";
			lblBuild.Text = m_Build;
		}

		#endregion

		#region Methods
		/// <summary>
		/// Turns the dialog into a modeless splash screen: no control box or OK button, kept above
		/// other windows. With the designer interval of 10000 ms, the first fade tick comes ten
		/// seconds after showing.
		/// </summary>
		public void Splash()
		{
			FormBorderStyle = FormBorderStyle.Fixed3D;
			ControlBox = false;
			cmdOK.Visible = false;
			this.tmrSplash.Enabled = true;
			this.TopMost = true;
			this.Text = "";
			base.Show();
		}

		/// <summary>
		/// With 10 ms between ticks, the rest of the fade runs in short steps instead of one step
		/// every ten seconds.
		/// </summary>
		public void FadeOut()
		{
			//speed up the fade
			tmrSplash.Interval = 10;
		}

		/// <summary>
		/// Each tick lowers opacity by 0.02, so from full opacity about 50 ticks bring it to zero.
		/// Only then is the timer stopped and the form closed.
		/// </summary>
		private void tmrSplash_Tick(object sender, System.EventArgs e)
		{
			this.Opacity -= .02;
			if (this.Opacity == 0)
			{
				this.tmrSplash.Enabled = false;
				this.Close();
			}
		}

		/// <summary>
		/// Hands the label's current text to the shell, so whatever SetLogo or the settings URL put
		/// there is what opens. On failure the error is logged and the user is told the link cannot
		/// be opened.
		/// </summary>
		private void LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			try
			{
				((LinkLabel)sender).LinkVisited = true;
				System.Diagnostics.Process.Start(((LinkLabel)sender).Text);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				MessageBox.Show(WmuxCommonCS.GlobalResource.frmAboutMsg_CannotOpenLink);
			}
		}

		private void AddEvents()
		{
			try
			{
				// Called at the end of a successful constructor run; RemoveEvents undoes these
				// same four subscriptions.
				this.Load += new System.EventHandler(frmAbout_Load);
				this.cmdOK.Click += new System.EventHandler(cmdOk_Click);
				this.tmrSplash.Tick += new System.EventHandler(tmrSplash_Tick);
				this.lblLink.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(LinkClicked);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Removing with new delegates works because delegates to the same method on the same
		/// instance compare equal.
		/// </summary>
		private void RemoveEvents()
		{
			try
			{
				this.cmdOK.Click -= new System.EventHandler(cmdOk_Click);
				this.tmrSplash.Tick -= new System.EventHandler(tmrSplash_Tick);
				this.lblLink.LinkClicked -= new System.Windows.Forms.LinkLabelLinkClickedEventHandler(LinkClicked);
				this.Load -= new System.EventHandler(frmAbout_Load);
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
			}
		}

		/// <summary>
		/// Returns true only when the resolved path names an existing file, and leaves that path in
		/// strPath. It reads the MSINFO key's PATH value first. If that key or value is missing, it
		/// takes the folder from the Shared Tools Location key and appends MSInfo32.exe. Any other
		/// exception is logged and gives false.
		/// </summary>
		public bool GetMsinfo32Path(ref string strPath)
		{
			try
			{
				strPath = string.Empty;
				object objRegVal = null;
				Microsoft.Win32.RegistryKey objReg = Microsoft.Win32.Registry.LocalMachine;
				if (objReg != null)
				{
					objReg = objReg.OpenSubKey(gREGKEYSYSINFO);
					if (objReg != null)
						objRegVal = objReg.GetValue(gREGVALSYSINFO);
					if (objRegVal == null)
					{
						objReg = Microsoft.Win32.Registry.LocalMachine.OpenSubKey(gREGKEYSYSINFOLOC);
						if (objReg != null)
						{
							objRegVal = objReg.GetValue(gREGVALSYSINFOLOC);
							if (objRegVal != null)
								strPath = Path.Combine(objRegVal.ToString(), @"MSInfo32.exe");
						}
					}
					else
						strPath = objRegVal.ToString();
					try
					{
						// When neither key gave a value, strPath is still empty and FileInfo
						// throws ArgumentException. The method then returns false with strPath
						// empty.
						FileInfo fi = new System.IO.FileInfo(strPath);
						return fi.Exists;
					}
					catch (ArgumentException)
					{
						strPath = string.Empty;
					}
				}
				return false;
			}
			catch (Exception ex)
			{
				ErrorLogger.addToLog(ex.StackTrace, ex.Message);
				return false;
			}
		}

		/// <summary>
		/// Only Win32Exception, as when the file cannot be started, is caught and shown as a
		/// warning; other exceptions go to the caller's handler.
		/// </summary>
		private void StartSysInfo(string strSysInfo)
		{
			try
			{
				System.Diagnostics.Process.Start(strSysInfo);
			}
			catch (Win32Exception e)
			{
				MessageBox.Show(this, e.Message, Application.ProductName,
								MessageBoxButtons.OK, MessageBoxIcon.Warning);
			}
		}
		#endregion
	}
}
