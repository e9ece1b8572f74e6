namespace BraveRo
{
    partial class frmSpectrumView
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                RemoveHandlers();
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmSpectrumView));
            this.toolStripMain = new System.Windows.Forms.ToolStrip();
            this.tlsStart = new System.Windows.Forms.ToolStripButton();
            this.tlsStop = new System.Windows.Forms.ToolStripButton();
            this.tlsRestart = new System.Windows.Forms.ToolStripButton();
            this.tlsTimeout = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tlsShowSite = new System.Windows.Forms.ToolStripDropDownButton();
            this.tlsSiteLocal = new System.Windows.Forms.ToolStripMenuItem();
            this.tlsSiteRemote = new System.Windows.Forms.ToolStripMenuItem();
            this.tlsShowAntenna = new System.Windows.Forms.ToolStripDropDownButton();
            this.tlsAntennaA = new System.Windows.Forms.ToolStripMenuItem();
            this.tlsAntennaB = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tlsClose = new System.Windows.Forms.ToolStripButton();
            this.pnlGraph = new System.Windows.Forms.Panel();
            this.zedGraphControl1 = new ZedGraph.ZedGraphControl();
            this.menuStripMain = new System.Windows.Forms.MenuStrip();
            this.fileToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSaveImage = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSave = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuClose = new System.Windows.Forms.ToolStripMenuItem();
            this.viewToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShowSite = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSiteLocal = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuSiteRemote = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShowAntenna = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAntennaA = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAntennaB = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator4 = new System.Windows.Forms.ToolStripSeparator();
            this.mnuShowMax = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShowAvg = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShowDfs = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuShowCurrentChannel = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripSeparator5 = new System.Windows.Forms.ToolStripSeparator();
            this.restoreWindowDefaultsToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuActions = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuStart = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuStop = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuRestart = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuHelpPage = new System.Windows.Forms.ToolStripMenuItem();
            this.mnuAppHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.saveFileDialog = new System.Windows.Forms.SaveFileDialog();
            this.toolStripMain.SuspendLayout();
            this.pnlGraph.SuspendLayout();
            this.menuStripMain.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStripMain
            // 
            this.toolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tlsStart,
            this.tlsStop,
            this.tlsRestart,
            this.tlsTimeout,
            this.toolStripSeparator1,
            this.tlsShowSite,
            this.tlsShowAntenna,
            this.toolStripSeparator2,
            this.tlsClose});
            this.toolStripMain.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.HorizontalStackWithOverflow;
            this.toolStripMain.Location = new System.Drawing.Point(0, 24);
            this.toolStripMain.Name = "toolStripMain";
            this.toolStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.toolStripMain.Size = new System.Drawing.Size(930, 38);
            this.toolStripMain.TabIndex = 1;
            this.toolStripMain.Text = "toolStrip1";
            // 
            // tlsStart
            // 
            this.tlsStart.Image = global::BraveRo.Properties.Resources.Play;
            this.tlsStart.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tlsStart.Name = "tlsStart";
            this.tlsStart.Size = new System.Drawing.Size(81, 35);
            this.tlsStart.Tag = "frmSpectrumViewTxt_btnStart";
            this.tlsStart.Text = "Start Analysis";
            this.tlsStart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tlsStart.Click += new System.EventHandler(this.tlsStart_Click);
            // 
            // tlsStop
            // 
            this.tlsStop.Image = global::BraveRo.Properties.Resources.Stop;
            this.tlsStop.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tlsStop.Name = "tlsStop";
            this.tlsStop.Size = new System.Drawing.Size(81, 35);
            this.tlsStop.Tag = "frmSpectrumViewTxt_btnStop";
            this.tlsStop.Text = "Stop Analysis";
            this.tlsStop.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tlsStop.Click += new System.EventHandler(this.tlsStop_Click);
            // 
            // tlsRestart
            // 
            this.tlsRestart.Image = global::BraveRo.Properties.Resources.restart;
            this.tlsRestart.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tlsRestart.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.tlsRestart.Name = "tlsRestart";
            this.tlsRestart.Size = new System.Drawing.Size(93, 35);
            this.tlsRestart.Tag = "frmSpectrumViewTxt_btnRestart";
            this.tlsRestart.Text = "Restart Analysis";
            this.tlsRestart.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tlsRestart.Click += new System.EventHandler(this.tlsRestart_Click);
            // 
            // tlsTimeout
            // 
            this.tlsTimeout.Image = global::BraveRo.Properties.Resources.timer01;
            this.tlsTimeout.ImageTransparentColor = System.Drawing.Color.MediumAquamarine;
            this.tlsTimeout.Name = "tlsTimeout";
            this.tlsTimeout.Size = new System.Drawing.Size(56, 35);
            this.tlsTimeout.Text = "Timeout";
            this.tlsTimeout.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tlsTimeout.Click += new System.EventHandler(this.tlsTimeout_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 38);
            // 
            // tlsShowSite
            // 
            this.tlsShowSite.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tlsSiteLocal,
            this.tlsSiteRemote});
            this.tlsShowSite.Image = global::BraveRo.Properties.Resources.site_A;
            this.tlsShowSite.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tlsShowSite.Name = "tlsShowSite";
            this.tlsShowSite.Size = new System.Drawing.Size(71, 35);
            this.tlsShowSite.Tag = "frmSpectrumViewTxt_mnuShowSite";
            this.tlsShowSite.Text = "Show Site";
            this.tlsShowSite.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            // 
            // tlsSiteLocal
            // 
            this.tlsSiteLocal.CheckOnClick = true;
            this.tlsSiteLocal.Name = "tlsSiteLocal";
            this.tlsSiteLocal.Size = new System.Drawing.Size(99, 22);
            this.tlsSiteLocal.Tag = "genTxt_LocalSite";
            this.tlsSiteLocal.Text = "Site1";
            this.tlsSiteLocal.Click += new System.EventHandler(this.tlsSite_Click);
            // 
            // tlsSiteRemote
            // 
            this.tlsSiteRemote.CheckOnClick = true;
            this.tlsSiteRemote.Name = "tlsSiteRemote";
            this.tlsSiteRemote.Size = new System.Drawing.Size(99, 22);
            this.tlsSiteRemote.Tag = "genTxt_RemoteSite";
            this.tlsSiteRemote.Text = "Site2";
            this.tlsSiteRemote.Click += new System.EventHandler(this.tlsSite_Click);
            // 
            // tlsShowAntenna
            // 
            this.tlsShowAntenna.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tlsAntennaA,
            this.tlsAntennaB});
            this.tlsShowAntenna.Image = global::BraveRo.Properties.Resources.Antenna;
            this.tlsShowAntenna.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tlsShowAntenna.ImageTransparentColor = System.Drawing.Color.Transparent;
            this.tlsShowAntenna.Name = "tlsShowAntenna";
            this.tlsShowAntenna.Size = new System.Drawing.Size(97, 35);
            this.tlsShowAntenna.Tag = "frmSpectrumViewTxt_mnuShowAntenna";
            this.tlsShowAntenna.Text = "Show Antenna";
            this.tlsShowAntenna.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            // 
            // tlsAntennaA
            // 
            this.tlsAntennaA.CheckOnClick = true;
            this.tlsAntennaA.Name = "tlsAntennaA";
            this.tlsAntennaA.Size = new System.Drawing.Size(130, 22);
            this.tlsAntennaA.Tag = "frmSpectrumViewTxt_mnuAntennaA";
            this.tlsAntennaA.Text = "Antenna A";
            this.tlsAntennaA.Click += new System.EventHandler(this.tlsChain_Click);
            // 
            // tlsAntennaB
            // 
            this.tlsAntennaB.CheckOnClick = true;
            this.tlsAntennaB.Name = "tlsAntennaB";
            this.tlsAntennaB.Size = new System.Drawing.Size(130, 22);
            this.tlsAntennaB.Tag = "frmSpectrumViewTxt_mnuAntennaB";
            this.tlsAntennaB.Text = "Antenna B";
            this.tlsAntennaB.Click += new System.EventHandler(this.tlsChain_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 38);
            // 
            // tlsClose
            // 
            this.tlsClose.Image = global::BraveRo.Properties.Resources.Close;
            this.tlsClose.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tlsClose.Name = "tlsClose";
            this.tlsClose.Size = new System.Drawing.Size(40, 35);
            this.tlsClose.Tag = "genTxt_tbtnClose";
            this.tlsClose.Text = "Close";
            this.tlsClose.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText;
            this.tlsClose.Click += new System.EventHandler(this.tslClose_Click);
            // 
            // pnlGraph
            // 
            this.pnlGraph.Controls.Add(this.zedGraphControl1);
            this.pnlGraph.Dock = System.Windows.Forms.DockStyle.Fill;
            this.pnlGraph.Location = new System.Drawing.Point(0, 62);
            this.pnlGraph.Name = "pnlGraph";
            this.pnlGraph.Size = new System.Drawing.Size(930, 665);
            this.pnlGraph.TabIndex = 8;
            // 
            // zedGraphControl1
            // 
            this.zedGraphControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.zedGraphControl1.IsEnableHPan = false;
            this.zedGraphControl1.IsEnableVPan = false;
            this.zedGraphControl1.IsEnableWheelZoom = false;
            this.zedGraphControl1.Location = new System.Drawing.Point(0, 0);
            this.zedGraphControl1.Name = "zedGraphControl1";
            this.zedGraphControl1.ScrollGrace = 0D;
            this.zedGraphControl1.ScrollMaxX = 0D;
            this.zedGraphControl1.ScrollMaxY = 0D;
            this.zedGraphControl1.ScrollMaxY2 = 0D;
            this.zedGraphControl1.ScrollMinX = 0D;
            this.zedGraphControl1.ScrollMinY = 0D;
            this.zedGraphControl1.ScrollMinY2 = 0D;
            this.zedGraphControl1.Size = new System.Drawing.Size(930, 665);
            this.zedGraphControl1.TabIndex = 0;
            // 
            // menuStripMain
            // 
            this.menuStripMain.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.fileToolStripMenuItem,
            this.viewToolStripMenuItem,
            this.mnuActions,
            this.mnuHelp});
            this.menuStripMain.Location = new System.Drawing.Point(0, 0);
            this.menuStripMain.Name = "menuStripMain";
            this.menuStripMain.RenderMode = System.Windows.Forms.ToolStripRenderMode.System;
            this.menuStripMain.Size = new System.Drawing.Size(930, 24);
            this.menuStripMain.TabIndex = 9;
            this.menuStripMain.Text = "menuStrip1";
            // 
            // fileToolStripMenuItem
            // 
            this.fileToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSaveImage,
            this.mnuSave,
            this.mnuClose});
            this.fileToolStripMenuItem.Name = "fileToolStripMenuItem";
            this.fileToolStripMenuItem.Size = new System.Drawing.Size(37, 20);
            this.fileToolStripMenuItem.Tag = "genTxt_mnuFile";
            this.fileToolStripMenuItem.Text = "File";
            // 
            // mnuSaveImage
            // 
            this.mnuSaveImage.Name = "mnuSaveImage";
            this.mnuSaveImage.Size = new System.Drawing.Size(159, 22);
            this.mnuSaveImage.Tag = "frmSpectrumViewTxt_mnuSaveImage";
            this.mnuSaveImage.Text = "Save &Image As...";
            this.mnuSaveImage.Click += new System.EventHandler(this.mnuSaveImage_Click);
            // 
            // mnuSave
            // 
            this.mnuSave.Name = "mnuSave";
            this.mnuSave.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.S)));
            this.mnuSave.Size = new System.Drawing.Size(159, 22);
            this.mnuSave.Tag = "genTxt_mnuSave";
            this.mnuSave.Text = "&Save...";
            this.mnuSave.Click += new System.EventHandler(this.mnuSave_Click);
            // 
            // mnuClose
            // 
            this.mnuClose.Name = "mnuClose";
            this.mnuClose.Size = new System.Drawing.Size(159, 22);
            this.mnuClose.Tag = "genTxt_mnuClose";
            this.mnuClose.Text = "&Close";
            this.mnuClose.Click += new System.EventHandler(this.tslClose_Click);
            // 
            // viewToolStripMenuItem
            // 
            this.viewToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuShowSite,
            this.mnuShowAntenna,
            this.toolStripSeparator4,
            this.mnuShowMax,
            this.mnuShowAvg,
            this.mnuShowDfs,
            this.mnuShowCurrentChannel,
            this.toolStripSeparator5,
            this.restoreWindowDefaultsToolStripMenuItem});
            this.viewToolStripMenuItem.Name = "viewToolStripMenuItem";
            this.viewToolStripMenuItem.Size = new System.Drawing.Size(44, 20);
            this.viewToolStripMenuItem.Tag = "genTxt_mnuView";
            this.viewToolStripMenuItem.Text = "View";
            // 
            // mnuShowSite
            // 
            this.mnuShowSite.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuSiteLocal,
            this.mnuSiteRemote});
            this.mnuShowSite.Name = "mnuShowSite";
            this.mnuShowSite.Size = new System.Drawing.Size(247, 22);
            this.mnuShowSite.Tag = "frmSpectrumViewTxt_mnuShowSite";
            this.mnuShowSite.Text = "Show Site";
            // 
            // mnuSiteLocal
            // 
            this.mnuSiteLocal.CheckOnClick = true;
            this.mnuSiteLocal.Name = "mnuSiteLocal";
            this.mnuSiteLocal.Size = new System.Drawing.Size(99, 22);
            this.mnuSiteLocal.Tag = "genTxt_LocalSite";
            this.mnuSiteLocal.Text = "Site1";
            this.mnuSiteLocal.Click += new System.EventHandler(this.tlsSite_Click);
            // 
            // mnuSiteRemote
            // 
            this.mnuSiteRemote.CheckOnClick = true;
            this.mnuSiteRemote.Name = "mnuSiteRemote";
            this.mnuSiteRemote.Size = new System.Drawing.Size(99, 22);
            this.mnuSiteRemote.Tag = "genTxt_RemoteSite";
            this.mnuSiteRemote.Text = "Site2";
            this.mnuSiteRemote.Click += new System.EventHandler(this.tlsSite_Click);
            // 
            // mnuShowAntenna
            // 
            this.mnuShowAntenna.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuAntennaA,
            this.mnuAntennaB});
            this.mnuShowAntenna.Name = "mnuShowAntenna";
            this.mnuShowAntenna.Size = new System.Drawing.Size(247, 22);
            this.mnuShowAntenna.Tag = "frmSpectrumViewTxt_mnuShowAntenna";
            this.mnuShowAntenna.Text = "Show Antenna";
            // 
            // mnuAntennaA
            // 
            this.mnuAntennaA.CheckOnClick = true;
            this.mnuAntennaA.Name = "mnuAntennaA";
            this.mnuAntennaA.Size = new System.Drawing.Size(130, 22);
            this.mnuAntennaA.Tag = "frmSpectrumViewTxt_mnuAntennaA";
            this.mnuAntennaA.Text = "Antenna A";
            this.mnuAntennaA.Click += new System.EventHandler(this.tlsChain_Click);
            // 
            // mnuAntennaB
            // 
            this.mnuAntennaB.CheckOnClick = true;
            this.mnuAntennaB.Name = "mnuAntennaB";
            this.mnuAntennaB.Size = new System.Drawing.Size(130, 22);
            this.mnuAntennaB.Tag = "frmSpectrumViewTxt_mnuAntennaB";
            this.mnuAntennaB.Text = "Antenna B";
            this.mnuAntennaB.Click += new System.EventHandler(this.tlsChain_Click);
            // 
            // toolStripSeparator4
            // 
            this.toolStripSeparator4.Name = "toolStripSeparator4";
            this.toolStripSeparator4.Size = new System.Drawing.Size(244, 6);
            // 
            // mnuShowMax
            // 
            this.mnuShowMax.CheckOnClick = true;
            this.mnuShowMax.Name = "mnuShowMax";
            this.mnuShowMax.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.M)));
            this.mnuShowMax.Size = new System.Drawing.Size(247, 22);
            this.mnuShowMax.Tag = "frmSpectrumViewTxt_mnuShowMax";
            this.mnuShowMax.Text = "Show Max";
            this.mnuShowMax.Click += new System.EventHandler(this.MenuClick_ShowMax);
            // 
            // mnuShowAvg
            // 
            this.mnuShowAvg.CheckOnClick = true;
            this.mnuShowAvg.Name = "mnuShowAvg";
            this.mnuShowAvg.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.A)));
            this.mnuShowAvg.Size = new System.Drawing.Size(247, 22);
            this.mnuShowAvg.Tag = "frmSpectrumViewTxt_mnuShowAvg";
            this.mnuShowAvg.Text = "Show Average";
            this.mnuShowAvg.Click += new System.EventHandler(this.MenuClick_ShowAverage);
            // 
            // mnuShowDfs
            // 
            this.mnuShowDfs.CheckOnClick = true;
            this.mnuShowDfs.Name = "mnuShowDfs";
            this.mnuShowDfs.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.D)));
            this.mnuShowDfs.Size = new System.Drawing.Size(247, 22);
            this.mnuShowDfs.Tag = "frmSpectrumViewTxt_mnuShowDfs";
            this.mnuShowDfs.Text = "Show DFS Info";
            this.mnuShowDfs.Click += new System.EventHandler(this.MenuClick_ShowDFSInfo);
            // 
            // mnuShowCurrentChannel
            // 
            this.mnuShowCurrentChannel.CheckOnClick = true;
            this.mnuShowCurrentChannel.Name = "mnuShowCurrentChannel";
            this.mnuShowCurrentChannel.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Alt | System.Windows.Forms.Keys.E)));
            this.mnuShowCurrentChannel.Size = new System.Drawing.Size(247, 22);
            this.mnuShowCurrentChannel.Tag = "frmSpectrumViewTxt_mnuShowCurrentChannel";
            this.mnuShowCurrentChannel.Text = "Show Current Channel";
            this.mnuShowCurrentChannel.Click += new System.EventHandler(this.MenuClick_ShowCurrentChannel);
            // 
            // toolStripSeparator5
            // 
            this.toolStripSeparator5.Name = "toolStripSeparator5";
            this.toolStripSeparator5.Size = new System.Drawing.Size(244, 6);
            // 
            // restoreWindowDefaultsToolStripMenuItem
            // 
            this.restoreWindowDefaultsToolStripMenuItem.Name = "restoreWindowDefaultsToolStripMenuItem";
            this.restoreWindowDefaultsToolStripMenuItem.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.R)));
            this.restoreWindowDefaultsToolStripMenuItem.Size = new System.Drawing.Size(247, 22);
            this.restoreWindowDefaultsToolStripMenuItem.Tag = "genTxt_mnuRestoreFormDefaults";
            this.restoreWindowDefaultsToolStripMenuItem.Text = "&Restore Window Defaults";
            this.restoreWindowDefaultsToolStripMenuItem.Click += new System.EventHandler(this.restoreWindowDefaultsToolStripMenuItem_Click);
            // 
            // mnuActions
            // 
            this.mnuActions.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuStart,
            this.mnuStop,
            this.mnuRestart});
            this.mnuActions.Name = "mnuActions";
            this.mnuActions.Size = new System.Drawing.Size(59, 20);
            this.mnuActions.Tag = "frmSpectrumViewTxt_mnuActions";
            this.mnuActions.Text = "Actions";
            // 
            // mnuStart
            // 
            this.mnuStart.Name = "mnuStart";
            this.mnuStart.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.O)));
            this.mnuStart.Size = new System.Drawing.Size(252, 22);
            this.mnuStart.Tag = "frmSpectrumViewTxt_mnuStart";
            this.mnuStart.Text = "Start Spectrum Analysis";
            this.mnuStart.Click += new System.EventHandler(this.tlsStart_Click);
            // 
            // mnuStop
            // 
            this.mnuStop.Name = "mnuStop";
            this.mnuStop.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.T)));
            this.mnuStop.Size = new System.Drawing.Size(252, 22);
            this.mnuStop.Tag = "frmSpectrumViewTxt_mnuStop";
            this.mnuStop.Text = "Stop Spectrum Analysis";
            this.mnuStop.Click += new System.EventHandler(this.tlsStop_Click);
            // 
            // mnuRestart
            // 
            this.mnuRestart.Name = "mnuRestart";
            this.mnuRestart.ShortcutKeys = ((System.Windows.Forms.Keys)((System.Windows.Forms.Keys.Control | System.Windows.Forms.Keys.U)));
            this.mnuRestart.Size = new System.Drawing.Size(252, 22);
            this.mnuRestart.Tag = "frmSpectrumViewTxt_mnuRestart";
            this.mnuRestart.Text = "Restart Spectrum Analysis";
            this.mnuRestart.Click += new System.EventHandler(this.tlsRestart_Click);
            // 
            // mnuHelp
            // 
            this.mnuHelp.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.mnuHelpPage,
            this.mnuAppHelp});
            this.mnuHelp.Name = "mnuHelp";
            this.mnuHelp.Size = new System.Drawing.Size(44, 20);
            this.mnuHelp.Tag = "genTxt_mnuHelp";
            this.mnuHelp.Text = "Help";
            // 
            // mnuHelpPage
            // 
            this.mnuHelpPage.Name = "mnuHelpPage";
            this.mnuHelpPage.Size = new System.Drawing.Size(156, 22);
            this.mnuHelpPage.Tag = "frmSpectrumViewTxt_mnuHelpPage";
            this.mnuHelpPage.Text = "Help Page...";
            this.mnuHelpPage.Click += new System.EventHandler(this.mnuHelpPage_Click);
            // 
            // mnuAppHelp
            // 
            this.mnuAppHelp.Name = "mnuAppHelp";
            this.mnuAppHelp.ShortcutKeys = System.Windows.Forms.Keys.F1;
            this.mnuAppHelp.Size = new System.Drawing.Size(156, 22);
            this.mnuAppHelp.Text = "<Manager>";
            this.mnuAppHelp.Click += new System.EventHandler(this.mnuAppHelp_Click);
            // 
            // frmSpectrumView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(930, 727);
            this.Controls.Add(this.pnlGraph);
            this.Controls.Add(this.toolStripMain);
            this.Controls.Add(this.menuStripMain);
            this.Font = new System.Drawing.Font("Tahoma", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(204)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MainMenuStrip = this.menuStripMain;
            this.MaximizeBox = true;
            this.MinimumSize = new System.Drawing.Size(800, 600);
            this.Name = "frmSpectrumView";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Tag = "frmSpectrumViewTitle";
            this.Text = "Spectrum View";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmSpectrumView_FormClosing);
            this.Load += new System.EventHandler(this.Form1_Load);
            this.Resize += new System.EventHandler(this.Form1_Resize);
            this.toolStripMain.ResumeLayout(false);
            this.toolStripMain.PerformLayout();
            this.pnlGraph.ResumeLayout(false);
            this.menuStripMain.ResumeLayout(false);
            this.menuStripMain.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.ToolStrip toolStripMain;
        private System.Windows.Forms.ToolStripButton tlsStart;
        private System.Windows.Forms.ToolStripButton tlsStop;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
        private System.Windows.Forms.ToolStripButton tlsRestart;
        private System.Windows.Forms.ToolStripButton tlsClose;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator2;
        private System.Windows.Forms.ToolStripDropDownButton tlsShowSite;
        private System.Windows.Forms.ToolStripDropDownButton tlsShowAntenna;
        private System.Windows.Forms.ToolStripMenuItem tlsAntennaA;
        private System.Windows.Forms.ToolStripMenuItem tlsAntennaB;
        private System.Windows.Forms.Panel pnlGraph;
        private ZedGraph.ZedGraphControl zedGraphControl1;
        private System.Windows.Forms.MenuStrip menuStripMain;
        private System.Windows.Forms.ToolStripMenuItem fileToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuActions;
        private System.Windows.Forms.ToolStripMenuItem mnuStart;
        private System.Windows.Forms.ToolStripMenuItem mnuStop;
        private System.Windows.Forms.ToolStripMenuItem mnuRestart;
        private System.Windows.Forms.ToolStripMenuItem mnuHelp;
        private System.Windows.Forms.ToolStripMenuItem mnuClose;
        private System.Windows.Forms.ToolStripMenuItem mnuHelpPage;
        private System.Windows.Forms.ToolStripMenuItem mnuAppHelp;
        private System.Windows.Forms.ToolStripMenuItem viewToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuSave;
        private System.Windows.Forms.ToolStripMenuItem mnuShowSite;
        private System.Windows.Forms.ToolStripMenuItem mnuSiteLocal;
        private System.Windows.Forms.ToolStripMenuItem mnuSiteRemote;
        private System.Windows.Forms.ToolStripMenuItem mnuShowAntenna;
        private System.Windows.Forms.ToolStripMenuItem mnuAntennaA;
        private System.Windows.Forms.ToolStripMenuItem mnuAntennaB;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator4;
        private System.Windows.Forms.ToolStripMenuItem mnuShowAvg;
        private System.Windows.Forms.ToolStripMenuItem mnuShowDfs;
        private System.Windows.Forms.ToolStripMenuItem mnuShowCurrentChannel;
        private System.Windows.Forms.ToolStripMenuItem tlsSiteLocal;
        private System.Windows.Forms.ToolStripMenuItem tlsSiteRemote;
        private System.Windows.Forms.ToolStripMenuItem mnuSaveImage;
        private System.Windows.Forms.SaveFileDialog saveFileDialog;
        private System.Windows.Forms.ToolStripSeparator toolStripSeparator5;
        private System.Windows.Forms.ToolStripMenuItem restoreWindowDefaultsToolStripMenuItem;
        private System.Windows.Forms.ToolStripMenuItem mnuShowMax;
        private System.Windows.Forms.ToolStripButton tlsTimeout;
    }
}
