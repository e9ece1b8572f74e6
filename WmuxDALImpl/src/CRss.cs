namespace WmuxDALImpl
{
    using LogoFX.Core;
    using LogoFX.Data;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents RSS data
    /// </summary>
    public class CRss : Model, IRss
    {
        /// <summary>
        /// holds BTS RSS
        /// </summary>
        private int m_rssBts = -95;

        /// <summary>
        /// holds CPE/Lnk1 RSS
        /// </summary>
        private int m_rssCpe = -95;

        /// <summary>
        /// holds BTS RSS for channel 1
        /// </summary>
        private int m_rssBtsCh1 = -95;

        /// <summary>
        /// holds CPE/Lnk1 RSS for channel 1
        /// </summary>
        private int m_rssCpeCh1 = -95;

        /// <summary>
        /// holds BTS RSS for channel 2
        /// </summary>
        private int m_rssBtsCh2 = -95;

        /// <summary>
        /// holds CPE/Lnk1 RSS for channel 2
        /// </summary>
        private int m_rssCpeCh2 = -95;

        /// <summary>
        /// holds BTS RSS for channel 3
        /// </summary>
        private int m_rssBtsCh3 = -95;

        /// <summary>
        /// holds CPE/Lnk1 RSS for channel 3
        /// </summary>
        private int m_rssCpeCh3 = -95;

        /// <summary>
        /// hols Rss balance value for BTS
        /// </summary>
        private int m_rssBalBts;

        /// <summary>
        /// holds Rss balance for CPE
        /// </summary>
        private int m_rssBalCpe;

        /// <summary>
        /// holds the CPE notification icon
        /// </summary>
        private GlobalConsts.eNotifyIcon m_notifyCpeIcon;

        /// <summary>
        /// holds the BTS notification icon
        /// </summary>
        private GlobalConsts.eNotifyIcon m_notifyBtsIcon;
    
        /// <summary>
        /// Holds the threshold for CPE
        /// </summary>
        private int _rssThreshold;

        /// <summary>
        /// Holds the threshold for CPE HO
        /// </summary>
        private int _rssHoThreshold;

        /// <summary>
        /// Gets or sets RSS BTS
        /// Received level in BTS chain1 in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssBts
        {
            get
            {
                return m_rssBts;
            }

            internal set
            {
                // The value is stored as it arrives, with no range check; the -95 field default
                // stands until the first update.
                m_rssBts = value;

                this.OnPropertyChanged(() => this.RssBts);
            }
        }

        /// <summary>
        /// Gets or sets RSS CPE
        /// Received level in CPE chain1 for all (1, 2, 3) LAN ports, in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssCpe
        {
            get
            {
                return m_rssCpe;
            }

            internal set
            {
                m_rssCpe = value;

                this.OnPropertyChanged(() => this.RssCpe);
            }
        }

        /// <summary>
        /// Gets RSS Balance for BTS
        /// <remarks>Balance less then 0 means there is a disbalance on BTS between chain1 (right) and chain2 (left)</remarks>
        /// </summary>
        public int RssBalanceBts
        {
            get
            {
                return m_rssBalBts;
            }

            internal set
            {
                m_rssBalBts = value;
                // The icon is worked out before the change is raised, so handlers already see the
                // matching icon. No separate change event is raised for the icon.
                m_notifyBtsIcon = this.CheckNotification(value);

                this.OnPropertyChanged(() => this.RssBalanceBts);
            }
        }

        /// <summary>
        /// Gets RSS Balance for CPE
        /// <remarks>Balance less then 0 means there is a disbalance on CPE between chain1 (right) and chain2 (left)</remarks>
        /// </summary>
        public int RssBalanceCpe
        {
            get
            {
                return m_rssBalCpe;
            }

            internal set
            {
                m_rssBalCpe = value;
                // As on the BTS side, the icon follows the stored balance and is set before the
                // change is raised.
                m_notifyCpeIcon = this.CheckNotification(value);

                this.OnPropertyChanged(() => this.RssBalanceCpe);
            }
        }

        /// <summary>
        /// Gets or sets the Rss CPE threshold 
        /// </summary>
        public int RssMobilityThresholdCpe
        {
            get
            {
                return this._rssThreshold;
            }
            set
            {
                // Unlike the signal levels, this setter is public, and Clone copies it.
                this._rssThreshold = value;
                this.OnPropertyChanged(() => this.RssMobilityThresholdCpe);
            }
        }

        /// <summary>
        /// Gets RSS BTS Channel 1
        /// Received level in BTS chain1 in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssBtsCh1
        {
            get
            {
                return m_rssBtsCh1;
            }

            internal set
            {
                m_rssBtsCh1 = value;

                this.OnPropertyChanged(() => this.RssBtsCh1);
            }
        }

        /// <summary>
        /// Gets RSS BTS Channel 2
        /// Received level in BTS chain2 in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssBtsCh2
        {
            get
            {
                return m_rssBtsCh2;
            }

            internal set
            {
                m_rssBtsCh2 = value;

                this.OnPropertyChanged(() => this.RssBtsCh2);
            }
        }

        /// <summary>
        /// Gets RSS BTS Channel 3
        /// Received level in BTS chain3 in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssBtsCh3
        {
            get
            {
                return m_rssBtsCh3;
            }

            internal set
            {
                m_rssBtsCh3 = value;

                this.OnPropertyChanged(() => this.RssBtsCh3);
            }
        }

        /// <summary>
        /// Gets RSS CPE/Lnk1 Channel 1
        /// Received level in CPE chain1 for all (1, 2, 3) LAN ports, in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssCpeCh1
        {
            get
            {
                return m_rssCpeCh1;
            }

            internal set
            {
                m_rssCpeCh1 = value;

                this.OnPropertyChanged(() => this.RssCpeCh1);
            }
        }

        /// <summary>
        /// Gets RSS CPE/Lnk1 Channel 2
        /// Received level in CPE chain2 for all (1, 2, 3) LAN ports, in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssCpeCh2
        {
            get
            {
                return m_rssCpeCh2;
            }

            internal set
            {
                m_rssCpeCh2 = value;

                this.OnPropertyChanged(() => this.RssCpeCh2);
            }
        }

        /// <summary>
        /// Gets RSS CPE/Lnk1 Channel 3
        /// Received level in CPE chain3 for all (1, 2, 3) LAN ports, in dBm, Int: -400 .. 100.
        /// </summary>
        public int RssCpeCh3
        {
            get
            {
                return m_rssCpeCh3;
            }

            internal set
            {
                m_rssCpeCh3 = value;

                this.OnPropertyChanged(() => this.RssCpeCh3);
            }
        }

        /// <summary>
        /// Gets or sets the Rss CPE handover threshold 
        /// </summary>
        public int RssHoMobilityThreshold
        {
            get { return this._rssHoThreshold;}
            set 
            { 
                // This value is not copied by Clone and not reset by Clear.
                this._rssHoThreshold = value;
                this.OnPropertyChanged(() => this.RssHoMobilityThreshold);
            }
        }

        /// <summary>
        /// Checks the notification.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <returns>Notification icon GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_GR if value is 0.  GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_YW if value equals to -1 or +1.  GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_RD if value equals to -2 or +2.  otherwise - GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_GR.</returns>
        private GlobalConsts.eNotifyIcon CheckNotification(int value)
        {
            // A balance of 0 maps to the green icon.
            if (value == 0)
            {
                return GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_GR;
            }

            // A magnitude of 1 maps to yellow, in either direction.
            if (value == -1 || value == 1)
            {
                return GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_YW;
            }

            // A magnitude of 2 maps to red, in either direction.
            if (value == 2 || value == -2)
            {
                return GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_RD;
            }

            // Any other balance, including magnitudes of 3 and above, falls back to the same icon
            // as 0.
            return GlobalConsts.eNotifyIcon.FB_RSSI_BALANCE_GR;
        }
              
        /// <summary>
        /// Clones RSS
        /// </summary>
        /// <returns>Rss</returns>
        public IRss Clone()
        {
            // Only the mobility threshold is copied. Every signal level in the copy starts at the
            // -95 default and both balances start at 0.
            return new CRss()
                       {
                           RssMobilityThresholdCpe = this.RssMobilityThresholdCpe
                       };
        }
        /// <summary>
        /// Clear restores the -95 defaults and zero balances. Setting the balances to 0 also sets
        /// both icons back to green. The thresholds are left unchanged.
        /// </summary>
        public void Clear()
        {
            this.RssBts = -95;
            this.RssCpe = -95;
            // Setting a balance through its property, not its field, keeps the icon and the change
            // event in step.
            this.RssBalanceBts = 0;
            this.RssBalanceCpe = 0;
            this.RssBtsCh1 = -95;
            this.RssBtsCh2 = -95;
            this.RssBtsCh3 = -95;
            this.RssCpeCh1 = -95;
            this.RssCpeCh2 = -95;
            this.RssCpeCh3 = -95;
        }
    }
}
