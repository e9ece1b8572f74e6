/*
 * A dialog that lets the user browse for an executable and start it with the chosen site's IP
 * address followed by "wireless" as its arguments. The constructor stores the registry path parts,
 * applies the culture pass, then calls Init, which labels the two site radio buttons, disables the
 * remote one when no link is available, and loads or seeds the stored folder. That folder,
 * m_comboPathDir, is the state shared by the handlers: Browse uses it as the dialog's start folder
 * and replaces it with the chosen file's folder, and FormClosing writes it back to the registry.
 * Run checks that the chosen file exists before starting it against the selected site.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;
using Microsoft.Win32;
using System.Diagnostics;
using System.IO;
using WmuxCommonCS;
using WmuxBusinessLogic;

namespace BraveRo
{
    /// <summary>
    /// Dialog that picks the band-change executable, starts it against the local or remote site
    /// address, and keeps the last folder as "combopath" under
    /// HKCU\SOFTWARE\&lt;company&gt;\&lt;manager name with spaces removed&gt;\Combo.
    /// </summary>
    public class frmComboConfig1800 : Form
    {
        #region member variables

        /// <summary>
        /// Registry key name under SOFTWARE, used as given.
        /// </summary>
        private string m_WmuxCompany;
        /// <summary>
        /// Used as a registry key name below the company key, with every space removed wherever it
        /// is used.
        /// </summary>
        private string m_SeltaVelName;
        /// <summary>
        /// Default folder, with a trailing backslash. Init replaces it with the stored value, and
        /// Browse replaces it with the chosen file's folder, which has no trailing backslash.
        /// </summary>
        private string m_comboPathDir = Application.StartupPath + "\\ComboTool\\";

        #endregion

        #region Designer Members

        private System.ComponentModel.IContainer components;
        public System.Windows.Forms.Button btnOK;
        private System.Windows.Forms.Button btnChangeComboPath;
        private System.Windows.Forms.TextBox txComboPath;
        private System.Windows.Forms.OpenFileDialog openFileDialog1;
        private System.Windows.Forms.GroupBox grbLocalSite;
        public System.Windows.Forms.Button btRunCombo;
        private System.Windows.Forms.RadioButton rbtLocal;
        private System.Windows.Forms.RadioButton rbtRemote;
        private System.Windows.Forms.Label lblComboPath;
        private CLabelNotify cLabelNotify;
        private System.Windows.Forms.Label lblSelectSite;

        #endregion

        #region Constructor and Destructor

        public frmComboConfig1800(string p_WmuxCompany, string p_SeltaVelName)
        {
            InitializeComponent();
            UIMethods.ApplyCultureToForm(this);

            // Both fields must be set before Init runs, because Init builds the registry path from
            // them.
            m_WmuxCompany = p_WmuxCompany;
            m_SeltaVelName = p_SeltaVelName;
            // Init runs after the culture pass, so the site names it appends to the radio texts
            // are kept.
            Init();
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #endregion

        #region Methods

        #region Internal Methods

        /// <summary>
        /// Always returns true; failures are only logged. A missing company key makes the chained
        /// OpenSubKey call throw into the catch, and a missing manager key leaves the default
        /// folder in place.
        /// </summary>
        private bool Init()
        {
            try
            {
                //site rbtn
                rbtLocal.Text = GlobalResource.genTxt_btnSite + " " + Link.LocalSiteReflector.Name;
                rbtRemote.Text = GlobalResource.genTxt_btnSite + " " + Link.RemoteSiteReflector.Name;
                // rbtLocal is checked by default, so with no link Run always targets the local
                // site.
                if (!Link.LinkManager.LinkAvailable)
                {
                    rbtRemote.Enabled = false;
                }

                //get COMBO.EXE path from main user reg key
                RegistryKey regKeyComboPath = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", ""));

                if (regKeyComboPath == null)    
                {
                    return true;    //no entries are there yet!
                }

                // OpenSubKey opens keys read-only, so writing goes through CreateSubKey, which
                // opens them writable.
                regKeyComboPath = regKeyComboPath.OpenSubKey("Combo");

                if (regKeyComboPath == null)    //if no subkeys means no entries.
                {
                    //no entries, so create subkeys and store user specified values to it
                    regKeyComboPath = Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(m_WmuxCompany).CreateSubKey(m_SeltaVelName.Replace(" ", "")).CreateSubKey("Combo");
                    // Example: on a first run with no Combo key, the default
                    // StartupPath\ComboTool\ folder, trailing backslash included, is written here
                    // before the user has browsed.
                    regKeyComboPath.SetValue("combopath", m_comboPathDir, RegistryValueKind.String);
                }
                else
                {
                    //existing entries, so use them as defaults.
                    regKeyComboPath = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", "")).OpenSubKey("Combo");
                    // A missing "combopath" value makes ToString throw into the catch, leaving the
                    // default folder.
                    m_comboPathDir = regKeyComboPath.GetValue("combopath").ToString();     //default to last stored path
                }
            }
            catch (Exception ex)
            {
                // Logs the stack trace and the message; Init carries on to return true.
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
            return true;
        }

        /// <summary>
        /// Returns true as soon as Start returns without throwing; it does not wait for the tool or
        /// look at its exit code.
        /// </summary>
        private bool RunComboTool(string p_ipAddress, string p_ComboPath)
        {
            try
            {
                ProcessStartInfo psiComboTool = new ProcessStartInfo();
                psiComboTool.FileName = p_ComboPath;
                psiComboTool.Arguments = p_ipAddress + " wireless";

                Process psiCombo = new Process();
                psiCombo.StartInfo = psiComboTool;
                psiCombo.Start();

                return true;
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
                return false;
            }
        }

        #endregion

        #region Event Handling Methods

        private void btnChangeComboLocal_Click(object sender, EventArgs e)
        {
            try
            {
                openFileDialog1.CheckFileExists = true;
                openFileDialog1.CheckPathExists = true;
                openFileDialog1.Filter = "Combo Configuration files only (*.exe)|*.exe";
                openFileDialog1.InitialDirectory = m_comboPathDir;
                // Clears the designer's preset name "openFileDialog1" so the dialog opens with an
                // empty file name box.
                openFileDialog1.FileName = string.Empty;

                // Cancel leaves both the path text and the stored folder unchanged.
                if (openFileDialog1.ShowDialog() == DialogResult.Cancel)
                {
                    return;
                }

                txComboPath.Text = openFileDialog1.FileName;
                m_comboPathDir = Path.GetDirectoryName(openFileDialog1.FileName);
                // The file dialog can leave the process working directory at the browsed folder;
                // this sets it to a fixed one.
                Directory.SetCurrentDirectory(@"C:\");
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }

        private void btRunCombo_Click(object sender, EventArgs e)
        {
            // txComboPath starts empty on every open; the stored folder only seeds the dialog, so
            // the user must browse before Run.
            if (!File.Exists(txComboPath.Text))
            {
                // File.Exists returns false for an empty string, so a dialog where no file has
                // been picked yet ends here.
                MessageBox.Show(GlobalResource.frmComboConfig1800Msg_PathNotExists, this.Text);
                return;
            }

            // rbtLocal starts checked and rbtRemote is disabled when there is no link, so the
            // remote branch needs a link and an explicit choice.
            if (rbtLocal.Checked)
            {
                if (!RunComboTool(Link.LocalSiteReflector.IPParamsObj.IPAddress, txComboPath.Text))
                {
                    MessageBox.Show(GlobalResource.frmComboConfig1800Msg_FailedRunning, this.Text);
                }
            }
            else
            {
                // The remote address is read only when the remote site is the one selected.
                if (!RunComboTool(Link.RemoteSiteReflector.IPParamsObj.IPAddress, txComboPath.Text))
                {
                    MessageBox.Show(GlobalResource.frmComboConfig1800Msg_FailedRunning, this.Text);
                }
            }
        }

        /// <summary>
        /// Runs on every close, whether by the Close button, Enter, or the title bar, so the folder
        /// is saved however the dialog is left.
        /// </summary>
        private void frmComboConfig1800_FormClosing(object sender, FormClosingEventArgs e)
        {
            try
            {
                //Store in Registry the path for the COMBO.EXE
                RegistryKey regKeyComboPath = Registry.CurrentUser.OpenSubKey("SOFTWARE").OpenSubKey(m_WmuxCompany).OpenSubKey(m_SeltaVelName.Replace(" ", ""));

                // Saves only when the manager key exists, writing the folder even if unchanged.
                if (regKeyComboPath != null)
                {
                    //the application key exists, so store the last used COMBO directory under its Combo subkey
                    regKeyComboPath = Registry.CurrentUser.CreateSubKey("SOFTWARE").CreateSubKey(m_WmuxCompany).CreateSubKey(m_SeltaVelName.Replace(" ", "")).CreateSubKey("Combo");
                    // A string passed without a value kind is stored as a registry string, the
                    // same kind Init writes; the saved folder is the one from Init unless the user
                    // browsed.
                    regKeyComboPath.SetValue("combopath", m_comboPathDir);
                }             
            }
            catch (Exception ex)
            {
                ErrorLogger.addToLog(ex.StackTrace, ex.Message);
            }
        }
        /// <summary>
        /// btnOK is the AcceptButton, so Enter also closes and triggers the save in FormClosing.
        /// </summary>
        private void btnOK_Click(object sender, EventArgs e)
        {
            // Close raises FormClosing, where the folder is written back to the registry.
            Close();
        }
        #endregion

        #endregion

        #region Windows Form Designer generated code

        /// <summary>
        /// rbtLocal starts checked and btnOK is set as the AcceptButton; the Run handler and the
        /// Enter-key close depend on both of these.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmComboConfig1800));
            this.btnOK = new System.Windows.Forms.Button();
            this.btnChangeComboPath = new System.Windows.Forms.Button();
            this.txComboPath = new System.Windows.Forms.TextBox();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.grbLocalSite = new System.Windows.Forms.GroupBox();
            this.cLabelNotify = new WmuxCommonCS.CLabelNotify(this.components);
            this.lblSelectSite = new System.Windows.Forms.Label();
            this.lblComboPath = new System.Windows.Forms.Label();
            this.rbtRemote = new System.Windows.Forms.RadioButton();
            this.rbtLocal = new System.Windows.Forms.RadioButton();
            this.btRunCombo = new System.Windows.Forms.Button();
            this.grbLocalSite.SuspendLayout();
            this.SuspendLayout();
            // 
            // btnOK
            // 
            this.btnOK.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnOK.BackColor = System.Drawing.Color.Transparent;
            this.btnOK.Cursor = System.Windows.Forms.Cursors.Default;
            this.btnOK.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btnOK.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btnOK.Location = new System.Drawing.Point(363, 228);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(86, 24);
            this.btnOK.TabIndex = 181;
            this.btnOK.Tag = "genTxt_mnuClose";
            this.btnOK.Text = "&Close";
            this.btnOK.UseVisualStyleBackColor = false;
            this.btnOK.Click += new System.EventHandler(this.btnOK_Click);
            // 
            // btnChangeComboPath
            // 
            this.btnChangeComboPath.Location = new System.Drawing.Point(361, 34);
            this.btnChangeComboPath.Name = "btnChangeComboPath";
            this.btnChangeComboPath.Size = new System.Drawing.Size(85, 24);
            this.btnChangeComboPath.TabIndex = 186;
            this.btnChangeComboPath.Tag = "genTxt_btnBrowse";
            this.btnChangeComboPath.Text = "Browse...";
            this.btnChangeComboPath.UseVisualStyleBackColor = true;
            this.btnChangeComboPath.Click += new System.EventHandler(this.btnChangeComboLocal_Click);
            // 
            // txComboPath
            // 
            this.txComboPath.Location = new System.Drawing.Point(10, 35);
            this.txComboPath.Name = "txComboPath";
            this.txComboPath.ReadOnly = true;
            this.txComboPath.Size = new System.Drawing.Size(345, 20);
            this.txComboPath.TabIndex = 185;
            this.txComboPath.TabStop = false;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // grbLocalSite
            // 
            this.grbLocalSite.Controls.Add(this.cLabelNotify);
            this.grbLocalSite.Controls.Add(this.lblSelectSite);
            this.grbLocalSite.Controls.Add(this.lblComboPath);
            this.grbLocalSite.Controls.Add(this.rbtRemote);
            this.grbLocalSite.Controls.Add(this.rbtLocal);
            this.grbLocalSite.Controls.Add(this.btRunCombo);
            this.grbLocalSite.Controls.Add(this.btnChangeComboPath);
            this.grbLocalSite.Controls.Add(this.txComboPath);
            this.grbLocalSite.Location = new System.Drawing.Point(2, 5);
            this.grbLocalSite.Name = "grbLocalSite";
            this.grbLocalSite.Size = new System.Drawing.Size(452, 214);
            this.grbLocalSite.TabIndex = 187;
            this.grbLocalSite.TabStop = false;
            // 
            // cLabelNotify
            // 
            this.cLabelNotify.AutoSize = true;
            this.cLabelNotify.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, ((byte)(177)));
            this.cLabelNotify.Image = ((System.Drawing.Image)(resources.GetObject("cLabelNotify.Image")));
            this.cLabelNotify.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.cLabelNotify.Location = new System.Drawing.Point(10, 188);
            this.cLabelNotify.Name = "cLabelNotify";
            this.cLabelNotify.Size = new System.Drawing.Size(310, 13);
            this.cLabelNotify.TabIndex = 188;
            this.cLabelNotify.Tag = "frmComboConfig1800Txt_cLabelNotify";
            this.cLabelNotify.Text = "                            Run the Change Band tool for each site in turn";
            this.cLabelNotify.TextAlign = System.Drawing.ContentAlignment.BottomLeft;
            this.cLabelNotify.TooltipText = "";
            // 
            // lblSelectSite
            // 
            this.lblSelectSite.AutoSize = true;
            this.lblSelectSite.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblSelectSite.Location = new System.Drawing.Point(10, 82);
            this.lblSelectSite.Name = "lblSelectSite";
            this.lblSelectSite.Size = new System.Drawing.Size(164, 13);
            this.lblSelectSite.TabIndex = 194;
            this.lblSelectSite.Tag = "frmComboConfig1800Txt_lblSelectSite";
            this.lblSelectSite.Text = "Select Site to Change Band";
            // 
            // lblComboPath
            // 
            this.lblComboPath.AutoSize = true;
            this.lblComboPath.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.lblComboPath.Location = new System.Drawing.Point(10, 16);
            this.lblComboPath.Name = "lblComboPath";
            this.lblComboPath.Size = new System.Drawing.Size(214, 13);
            this.lblComboPath.TabIndex = 193;
            this.lblComboPath.Tag = "frmComboConfig1800Txt_lblComboPath";
            this.lblComboPath.Text = "Select path to the Change Band tool";
            // 
            // rbtRemote
            // 
            this.rbtRemote.AutoSize = true;
            this.rbtRemote.Location = new System.Drawing.Point(40, 123);
            this.rbtRemote.Name = "rbtRemote";
            this.rbtRemote.Size = new System.Drawing.Size(46, 17);
            this.rbtRemote.TabIndex = 192;
            this.rbtRemote.Tag = "genTxt_btnSite";
            this.rbtRemote.Text = "Site:";
            this.rbtRemote.UseVisualStyleBackColor = true;
            // 
            // rbtLocal
            // 
            this.rbtLocal.AutoSize = true;
            this.rbtLocal.Checked = true;
            this.rbtLocal.Location = new System.Drawing.Point(40, 101);
            this.rbtLocal.Name = "rbtLocal";
            this.rbtLocal.Size = new System.Drawing.Size(46, 17);
            this.rbtLocal.TabIndex = 191;
            this.rbtLocal.TabStop = true;
            this.rbtLocal.Tag = "genTxt_btnSite";
            this.rbtLocal.Text = "Site:";
            this.rbtLocal.UseVisualStyleBackColor = true;
            // 
            // btRunCombo
            // 
            this.btRunCombo.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btRunCombo.BackColor = System.Drawing.Color.Transparent;
            this.btRunCombo.Cursor = System.Windows.Forms.Cursors.Default;
            this.btRunCombo.FlatStyle = System.Windows.Forms.FlatStyle.System;
            this.btRunCombo.ForeColor = System.Drawing.SystemColors.ControlText;
            this.btRunCombo.Location = new System.Drawing.Point(10, 153);
            this.btRunCombo.Name = "btRunCombo";
            this.btRunCombo.Size = new System.Drawing.Size(85, 24);
            this.btRunCombo.TabIndex = 190;
            this.btRunCombo.Tag = "frmComboConfig1800Txt_btnRun";
            this.btRunCombo.Text = "Run";
            this.btRunCombo.UseVisualStyleBackColor = false;
            this.btRunCombo.Click += new System.EventHandler(this.btRunCombo_Click);
            // 
            // frmComboConfig1800
            // 
            this.AcceptButton = this.btnOK;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(461, 261);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.grbLocalSite);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "frmComboConfig1800";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Tag = "frmComboConfigTitle";
            this.Text = "Change Band";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmComboConfig1800_FormClosing);
            this.grbLocalSite.ResumeLayout(false);
            this.grbLocalSite.PerformLayout();
            this.ResumeLayout(false);
        }

        #endregion
    }
}
