using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using WmuxDALCommon;

namespace BraveRo
{
    /// <summary>
    /// Written for the build from its callers (011 frmCnfgMilRTGSS, 026 CPagePanelServices; no part
    /// declares it): edits the Tx ratio (ATDD) of a link, a track bar over the unit's allowed range
    /// in tenths of a percent (500 = 50%). Raises Changed when the user moves it; IsDirty compares
    /// with the value read from the unit.
    /// </summary>
    public class ctlTxRatioConfig : UserControl
    {
        public event EventHandler Changed;

        private readonly TrackBar m_track = new TrackBar();
        private readonly Label m_lblValue = new Label();
        private readonly Label m_lblSites = new Label();
        private CAtddMasterObj m_atdd;
        private int m_initialValue = -1;
        private bool m_loading;
        private bool m_forceSet;
        private bool m_isReadOnly;

        public ctlTxRatioConfig()
        {
            m_track.Dock = DockStyle.Top;
            m_track.TickStyle = TickStyle.None;
            m_track.SmallChange = 5;
            m_track.LargeChange = 50;
            m_lblValue.Dock = DockStyle.Top;
            m_lblValue.TextAlign = ContentAlignment.MiddleCenter;
            m_lblSites.Dock = DockStyle.Top;
            Controls.Add(m_lblSites);
            Controls.Add(m_lblValue);
            Controls.Add(m_track);
            m_track.ValueChanged += OnTrackValueChanged;
            ResetData();
        }

        private void OnTrackValueChanged(object sender, EventArgs e)
        {
            ShowValue();
            if (!m_loading && Changed != null) Changed(this, EventArgs.Empty);
        }

        private void ShowValue()
        {
            m_lblValue.Text = (m_track.Value / 10.0).ToString("0.0") + "%";
        }

        /// <summary>Writes the value even if unchanged (set by the wizard on installation).</summary>
        [DefaultValue(false)]
        public bool ForceSet
        {
            get { return m_forceSet; }
            set { m_forceSet = value; }
        }

        [DefaultValue(false)]
        public bool IsReadOnly
        {
            get { return m_isReadOnly; }
            set
            {
                m_isReadOnly = value;
                m_track.Enabled = !value;
            }
        }

        /// <summary>The chosen ratio in tenths of a percent, -1 before data is loaded.</summary>
        public int DesiredValue
        {
            get { return m_atdd == null ? -1 : m_track.Value; }
        }

        public bool IsDirty
        {
            get { return m_atdd != null && (m_forceSet || m_track.Value != m_initialValue); }
        }

        /// <summary>True when the chosen ratio is not the symmetric default (50%).</summary>
        public bool IsATTDConfigured
        {
            get { return DesiredValue != -1 && DesiredValue != CAtddMasterObj.ATDD_DEFAULT_RATIO; }
        }

        /// <summary>
        /// True when the chosen ratio lies outside the limits that every channel bandwidth allows;
        /// p_criticalParam then names the limit crossed.
        /// </summary>
        public bool IsOutsideSubLimits(ref string p_criticalParam)
        {
            if (m_atdd == null || !m_atdd.DrawSubLimits) return false;
            if (m_track.Value < m_atdd.SubMin)
            {
                p_criticalParam = (m_atdd.SubMin / 10.0).ToString("0.0") + "%";
                return true;
            }
            if (m_track.Value > m_atdd.SubMax)
            {
                p_criticalParam = (m_atdd.SubMax / 10.0).ToString("0.0") + "%";
                return true;
            }
            return false;
        }

        public void ResetData()
        {
            m_loading = true;
            m_atdd = null;
            m_initialValue = -1;
            m_forceSet = false;
            m_track.Minimum = 0;
            m_track.Maximum = 1000;
            m_track.Value = CAtddMasterObj.ATDD_DEFAULT_RATIO;
            m_lblSites.Text = string.Empty;
            ShowValue();
            m_loading = false;
        }

        /// <summary>
        /// Loads the unit's ratio and range. Returns false (nothing to show) when the unit does not
        /// report a Tx ratio.
        /// </summary>
        public bool InitData(bool p_isActionRequired, CAtddMasterObj p_atdd, string p_localName, string p_remoteName,
                             bool p_isLocalMaster, bool p_isHssAtdd, bool p_isCommandActive, bool p_readOnly)
        {
            if (p_atdd == null || !p_atdd.Supported) return false;
            m_loading = true;
            try
            {
                m_atdd = p_atdd;
                int min = p_atdd.Min >= 0 ? p_atdd.Min : 0;
                int max = p_atdd.Max > min ? p_atdd.Max : 1000;
                m_track.Minimum = min;
                m_track.Maximum = max;
                int value = p_atdd.Desired >= 0 ? p_atdd.Desired : p_atdd.Current;
                m_track.Value = Math.Max(min, Math.Min(max, value));
                m_initialValue = m_track.Value;
                m_forceSet = p_isActionRequired;
                if (!string.IsNullOrEmpty(p_localName) || !string.IsNullOrEmpty(p_remoteName))
                {
                    m_lblSites.Text = p_isLocalMaster ? p_localName : p_remoteName;
                }
                IsReadOnly = p_readOnly || m_isReadOnly;
                ShowValue();
            }
            finally
            {
                m_loading = false;
            }
            return true;
        }

        /// <summary>The chosen ratio becomes the value read from the unit (after a write).</summary>
        public void UpdateInitialValue()
        {
            m_initialValue = m_track.Value;
            m_forceSet = false;
        }
    }
}
