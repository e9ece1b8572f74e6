/*
 * Lets the operator view and change a spectrum analysis timeout in seconds. The timeout is saved
 * to the local site, and also to the remote site when that site has spectrum data. The constructor
 * subscribes to the site's data events and then requests the data. SiteDataUpdated fills the box
 * once and marks the form initialized, while SiteFailedGetData closes it. TxtTimeoutValueChanged
 * keeps _desiredTimeout in step with edits and caps them at the maximum. OkClick enforces the
 * minimum and saves only when the value differs from what the site reported.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WmuxBusinessLogic;
using WmuxCommonCS;
using WmuxCommonCS;

namespace BraveRo
{
    public class SpectrumTimeout : FormEx
    {
        /// <summary>
        /// Bounds in seconds: 86400 is 24 hours, 120 is 2 minutes.
        /// </summary>
        private const Int32 MAX_TIME_OUT = 86400;
        private const Int32 MIN_TIME_OUT = 120;

        /// <summary>
        /// Local site reflector, whose events drive loading and whose setObjData call performs the
        /// save.
        /// </summary>
        private readonly CODUSiteReflection2000 _site;
        /// <summary>
        /// Value to save: set from the site on load, then from each accepted edit, and 0 until the
        /// data arrives.
        /// </summary>
        private Int32 _desiredTimeout;
        /// <summary>
        /// Stays false until the first spectrum data arrives, so changes to the box before then are
        /// not taken as operator edits.
        /// </summary>
        private Boolean _initilaized;

        private IContainer components;
        private Button btnOk;
        private Button btCancel;
        private NumericalTextBox txtTimeout;
        private Label label1;
        private ToolTip Information;
        private ErrorProvider epValidation;

        /// <summary>
        /// True when the pending value differs from the site's reported timeout. In read-only mode
        /// edits are ignored, so this stays false and OK saves nothing.
        /// </summary>
        private Boolean IsDataDirty
		{
			get
			{
				return _site.SpectrumAnalysis.Timeout != _desiredTimeout;
			}
		}

        #region Constructor Store
        public SpectrumTimeout()
        {
            _site = (CODUSiteReflection2000)Link.LocalSiteReflector;

            InitializeComponent();

            // In read-only mode no range tooltip is set, and TxtTimeoutValueChanged drops every
            // change.
            txtTimeout.ReadOnly = Link.BLCLAdapter.ReadOnlyMode;
            if (!txtTimeout.ReadOnly)
            {
                Information.SetToolTip(txtTimeout, String.Format(GlobalResource.spectrumTimeoutRange, MIN_TIME_OUT, MAX_TIME_OUT));
            }

            AddEvents();
            // Handlers are also detached on close, which covers a dialog dismissed before any
            // reply arrives.
            this.FormClosed += (sender, e) => RemoveEvents();

            // Asks for the spectrum analysis data; the reply comes back through DataUpdated or
            // FailedGetData, so AddEvents must run first.
            Link.LinkManager.RaiseBLInterrupt(GlobalConsts.eBLInterruptTypes.SPECTRUM_ANALYSIS, null, GlobalConsts.eCommunityType.UNKNOW_COMM);
        }
        #endregion

        #region AddEvents / RemoveEvents
        //----------------------------------------------------------------
        private void AddEvents()
        {
			_site.DataUpdated += SiteDataUpdated;
			_site.FailedGetData += SiteFailedGetData;
        }

        private void RemoveEvents()
        {
			_site.DataUpdated -= SiteDataUpdated;
            _site.FailedGetData -= SiteFailedGetData;
        }
        #endregion

        //----------------------------------------------------------------
        #region UI Events
        private void CancelClick(Object sender, EventArgs e)
        {
            Close();
        }

		private void OkClick(Object sender, EventArgs e)
        {
			// With a box value of 119, the check below shows the range error and the dialog stays
			// open.
			Int32 desiredTimeout = (Int32)txtTimeout.Value;
            // Only the lower bound is checked here, because values above the maximum are already
            // clamped while typing.
            if (desiredTimeout < MIN_TIME_OUT)
            {
                epValidation.SetError(txtTimeout, String.Format(GlobalResource.spectrumTimeoutRange, MIN_TIME_OUT, MAX_TIME_OUT));
                return;
            }

			if (IsDataDirty)
			{
				// The saved value is the one kept by TxtTimeoutValueChanged; the local above only
				// gates the minimum.
				_site.SpectrumTimeout = _desiredTimeout;
				Boolean updateResult = _site.setObjData();

                // The remote site is written only after the local save succeeds and only when it
                // has spectrum data.
                if (updateResult && Link.RemoteSiteReflector.SpectrumAnalysis != null)
                {
                    ((CODUSiteReflection2000)Link.RemoteSiteReflector).SpectrumTimeout = _desiredTimeout;
                    Link.RemoteSiteReflector.setObjData();
                }
			}

            Close();
        }
        #endregion

        #region UI-Events // Model Updated\Failed
        //----------------------------------------------------------------
        private void SiteDataUpdated(GlobalConsts.eQueryStages queryStage)
        {
            // Site events may come from another thread, so the handler re-runs on the UI thread.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(
					new SiteReflectorHandler(SiteDataUpdated),
					new Object[] { queryStage }
				);
                return;
            }

            // Replies for other query stages do nothing here and keep the subscription in place.
            if (queryStage == GlobalConsts.eQueryStages.SPECTRUM_ANALYSIS)
            {
                // Unsubscribe after the first answer so later updates cannot overwrite what the
                // operator is typing.
                RemoveEvents();

                _desiredTimeout = _site.SpectrumAnalysis.Timeout;
                // This write happens while _initilaized is still false, so TxtTimeoutValueChanged
                // ignores it and _desiredTimeout keeps the site's value.
                txtTimeout.Value = (Double)_desiredTimeout;

                _initilaized = true;
            }
        }

        //----------------------------------------------------------------
        private void SiteFailedGetData(GlobalConsts.eCommunityType communityType, GlobalConsts.eQueryStages queryStage)
        {
            if (this.InvokeRequired)
            {
                this.BeginInvoke((MethodInvoker)delegate { SiteFailedGetData(communityType, queryStage); });
                return;
            }

            // Only a failure of the spectrum request closes the dialog; other stages are ignored.
            if (queryStage == GlobalConsts.eQueryStages.SPECTRUM_ANALYSIS)
            {
                RemoveEvents();
                Close();
            }
        }
        #endregion

        #region Edit boxes validation // Event data changed
        //----------------------------------------------------------------
        private void TxtTimeoutValueChanged(Object sender, EventArgs e)
        {
			if (!_initilaized || txtTimeout.ReadOnly)
			{
				return;
			}

			// Any earlier minimum error is cleared as soon as the value changes.
			epValidation.SetError(txtTimeout, "");
			Int32 value = (Int32)txtTimeout.Value;
			// Values up to and including 86400 are stored as typed. Larger ones are rewritten
			// below, and _desiredTimeout is not set on that path.
			if (value <= MAX_TIME_OUT)
			{
				_desiredTimeout = value;
				return;
			}

			// A value above the maximum is replaced by the maximum, so 90000 shows as 86400.
			txtTimeout.Clear();
			txtTimeout.AppendText(MAX_TIME_OUT.ToString());
        }

        #endregion

        #region Designer
        //----------------------------------------------------------------
        protected override void Dispose(Boolean disposing)
        {
            // The container owns the tooltip and error provider; base.Dispose handles the form and
            // its controls.
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds a label, the timeout box (unsigned integers, at most 7 characters), and OK and
        /// Cancel buttons. Cancel also carries the Cancel dialog result.
        /// </summary>
        private void InitializeComponent()
        {
            components = new Container();
            label1 = new Label();
            txtTimeout = new NumericalTextBox();
            btnOk = new Button();
            btCancel = new Button();
            Information = new ToolTip(components);
            epValidation = new ErrorProvider(components);
            ((ISupportInitialize)epValidation).BeginInit();
            this.SuspendLayout();
            // 
            // label1
            // 
            label1.AutoSize = true;
            label1.ForeColor = SystemColors.WindowText;
            label1.Location = new Point(12, 12);
            label1.Name = "label1";
            label1.Size = new Size(74, 13);
            label1.TabIndex = 49;
            label1.Text = "Timeout [sec]:";
            // 
            // txtTimeout
            // 
            txtTimeout.FloatingDigits = 1;
            txtTimeout.Location = new Point(92, 9);
            txtTimeout.MaxLength = 7;
            txtTimeout.Name = "txtTimeout";
            txtTimeout.NumberType = NumericalTextBox.NumericalTypes.UnsignedInteger;
            txtTimeout.Size = new Size(122, 20);
            txtTimeout.TabIndex = 2;
            txtTimeout.Text = "0";
            txtTimeout.TextAlign = HorizontalAlignment.Center;
            txtTimeout.Value = 0d;
            txtTimeout.ValueChanged += TxtTimeoutValueChanged;
            // 
            // btnOk
            // 
            btnOk.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btnOk.Location = new Point(67, 46);
            btnOk.Name = "btnOk";
            btnOk.Size = new Size(75, 23);
            btnOk.TabIndex = 0;
            btnOk.Text = "OK";
            btnOk.UseVisualStyleBackColor = true;
            btnOk.Click += OkClick;
            // 
            // btCancel
            // 
            btCancel.Anchor = AnchorStyles.Bottom | AnchorStyles.Right;
            btCancel.DialogResult = DialogResult.Cancel;
            btCancel.Location = new Point(148, 46);
            btCancel.Name = "btCancel";
            btCancel.Size = new Size(75, 23);
            btCancel.TabIndex = 1;
            btCancel.Text = "&Cancel";
            btCancel.UseVisualStyleBackColor = true;
            btCancel.Click += CancelClick;
            // 
            // Information
            // 
            Information.AutomaticDelay = 0;
            // 
            // epValidation
            // 
            epValidation.BlinkStyle = ErrorBlinkStyle.NeverBlink;
            epValidation.ContainerControl = this;
            // 
            // SpectrumTimeout
            // 
            this.AutoScaleDimensions = new SizeF(6f, 13f);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(240, 81);
            this.Controls.Add(label1);
            this.Controls.Add(txtTimeout);
            this.Controls.Add(btnOk);
            this.Controls.Add(btCancel);
            this.FormBorderStyle = FormBorderStyle.FixedDialog;
            this.HelpButton = false;
            this.Name = "SpectrumTimeout";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.StartPosition = FormStartPosition.CenterScreen;
            this.Text = "Spectrum Timeout";
            ((ISupportInitialize)epValidation).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
