namespace WmuxDALImpl
{
    using System;
    using LogoFX.Data;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents throughput data
    /// </summary>
    public class CThroughput : Model, IThroughput
    {
        /// <summary>
        /// Holds the capacity unit
        /// </summary>
        int m_capacityLimit;

        /// <summary>
        /// Holds the TP of Mbs.
        /// </summary>
        private double m_ulTput;

        /// <summary>
        ///  Holds the TP of Mbs.
        /// </summary>
        private double m_dlTput;

        /// <summary>
        /// Holds the Max UL for BTS..
        /// </summary>
        private double m_ulMaxTput;

        /// <summary>
        /// Holds the Max DL for BTS.
        /// </summary>
        private double m_dlMaxTput;

        /// <summary>
        /// Holds the TX data
        /// </summary>
        private int m_txOpMode;

        /// <summary>
        /// Saves the peak uplink throughput.
        /// </summary>
        private double m_peakUlTput;

        /// <summary>
        /// Saves the peak downlink throughput
        /// </summary>
        private double m_peakDlTput;

        /// <summary>
        /// Holds the raw UL TP value
        /// </summary>
        private double m_ulTputRaw;

        /// <summary>
        /// Holds the row DL TP value
        /// </summary>
        private double m_dlTputRaw;

        /// <summary>
        /// Holds the UL estimation value
        /// </summary>
        private double m_ulTputEst;

        /// <summary>
        /// Holds the DL estimation value
        /// </summary>
        private double m_dlTputEst;

        /// <summary>
        /// Gets the capacity limit fetched from the CPE SFP.
        /// </summary>
        public int CapacityLimit
        {
            // This setter raises a change only for CapacityLimit itself. The Limited* properties
            // are recomputed on read, but listeners are only told when the matching throughput
            // setter runs.
            get { return m_capacityLimit; }
            internal set { m_capacityLimit = value; this.OnPropertyChanged(() => this.CapacityLimit); }
        }

        /// <summary>
        ///   Gets the limited form of "ULThroughput" prop.
        /// as a rounded mbps digit.
        /// </summary>
        public double LimitedULThroughput
        {
            get
            {
                // The capacity is scaled by 1/1000 and rounded to one decimal before the
                // comparison. For example, 250000 gives a cap of 250.0, so 312.4 shows as 250.0.
                // With a capacity of 0 the result is 0, or -1 when the throughput is -1.
                return Math.Min(m_ulTput, Math.Round((double)CapacityLimit / 1000d, 1));
            }
        }

        /// <summary>
        ///   Gets the limited form of 'DLThroughput' prop, 
        /// as a rounded mbps digit.
        /// </summary>
        public double LimitedDLThroughput
        {
            get
            {
                return Math.Min(m_dlTput, Math.Round((double)CapacityLimit / 1000d, 1));
            }
        }

        /// <summary>
        ///   Gets the limited form of 'PeakULThroughput' prop, 
        /// as a rounded mbps digit.
        /// </summary>
        public double LimitedPeakULThroughput
        {
            get
            {
                // The setter stores the raw peak and the getter caps it on every read, so a later
                // change to CapacityLimit changes the value read back.
                return Math.Min(m_peakUlTput, Math.Round((double)CapacityLimit / 1000d, 1));
            }

            internal set { m_peakUlTput = value; this.OnPropertyChanged(() => this.LimitedPeakULThroughput); }
        }

        /// <summary>
        ///   Gets the limited form of 'PeakDLThroughput' prop, 
        /// as a rounded mbps digit.
        /// </summary>
        public double LimitedPeakDLThroughput
        {
            get
            {
                return Math.Min(m_peakDlTput, Math.Round((double)CapacityLimit / 1000d, 1));
            }

            internal set { m_peakDlTput = value; this.OnPropertyChanged(() => this.LimitedPeakDLThroughput); }
        }

        /// <summary>
        /// Gets calculated UL bits/s in Mbps, based on RawEthUL returned from Device, [-1 .. 1,2346M].
        /// </summary>
        public double ULThroughput
        {
            get { return m_ulTput; }
            // LimitedULThroughput depends on this field, so its change is raised here too.
            internal set { m_ulTput = value; this.OnPropertyChanged(() => this.ULThroughput); this.OnPropertyChanged(() => this.LimitedULThroughput); }
        }

        /// <summary>
        /// Gets calculated DL bits/s in Mbps, based on RawEthDL returned from Device, [-1 .. 1,5398M].
        /// </summary>
        public double DLThroughput
        {
            get { return m_dlTput; }
            // LimitedDLThroughput depends on this field, so its change is raised here too.
            internal set { m_dlTput = value; this.OnPropertyChanged(() => this.DLThroughput); this.OnPropertyChanged(() => this.LimitedDLThroughput); }
        }

        /// <summary>
        /// Gets raw value returned from Device, [-1, 0 .. 1,2346M].
        /// </summary>
        public double ULThroughputRaw
        {
            get { return m_ulTputRaw; }
            internal set { m_ulTputRaw = value; this.OnPropertyChanged(() => this.ULThroughputRaw); }
        }

        /// <summary>
        /// Gets raw value returned from Device, [-1, 0 .. 1,2346M].
        /// </summary>
        public double DLThroughputRaw
        {
            get { return m_dlTputRaw; }
            internal set { m_dlTputRaw = value; this.OnPropertyChanged(() => this.DLThroughputRaw); }
        }

        /// <summary>
        /// Gets Max Uplink Throughput for current configuration.
        /// MUST BE SENT IN MBPS from service layer, we will NOT convert it here
        /// </summary>
        public double ULMaxThroughput
        {
            get { return m_ulMaxTput; }
            internal set { m_ulMaxTput = value; this.OnPropertyChanged(() => this.ULMaxThroughput); }
        }

        /// <summary>
        /// Gets Max Downlink Throughput for current configuration.
        /// MUST BE SENT IN MBPS from service layer, we will NOT convert it here
        /// </summary>
        public double DLMaxThroughput
        {
            get { return m_dlMaxTput; }
            internal set { m_dlMaxTput = value; this.OnPropertyChanged(() => this.DLMaxThroughput); }
        }

        /// <summary>
        /// Gets TX operational mode.
        /// </summary>
        public int TxOpMode
        {
            get { return m_txOpMode; }
            internal set { m_txOpMode = value; this.OnPropertyChanged(() => this.TxOpMode); }
        }

        /// <summary>
        /// Gets calculated UL Estimation bits/s in Mbps, based on RawEthULEstimation returned from Device, [-1 .. 1,2346M].
        /// </summary>
        public double ULThroughputEst
        {
            get { return m_ulTputEst; }
            internal set { m_ulTputEst = value; this.OnPropertyChanged(() => this.ULThroughputEst); }
        }

        /// <summary>
        /// Gets calculated DL Estimation bits/s in Mbps, based on RawEthDLEstimation returned from Device, [-1 .. 1,2346M].
        /// </summary>
        public double DLThroughputEst
        {
            get { return m_dlTputEst; }
            internal set { m_dlTputEst = value; this.OnPropertyChanged(() => this.DLThroughputEst); }
        }

        /// <summary>
        /// Updates the data.
        /// </summary>
        /// <param name="other">The other.</param>
        public void UpdateData(CThroughput other)
        {
            if (other == null)
            {
                // A null source is ignored, and the current values stay as they are.
                return;
            }
            
            // CapacityLimit is copied first, so the Limited* change events raised by the next two
            // setters are read against the new cap.
            CapacityLimit = other.CapacityLimit;
            // The peak values are not copied; they keep whatever was set locally.
            ULThroughput = other.ULThroughput;
            DLThroughput = other.DLThroughput;
            ULThroughputRaw = other.ULThroughputRaw;
            DLThroughputRaw = other.DLThroughputRaw;
            ULMaxThroughput = other.ULMaxThroughput;
            DLMaxThroughput = other.DLMaxThroughput;
            ULThroughputEst = other.ULThroughputEst;
            DLThroughputEst = other.DLThroughputEst;
            TxOpMode = other.TxOpMode;
        }

        /// <summary>
        /// Calculates the current ethernet throughput - raw ethernet data will sent in bps
        /// calculation is to the next order round(Bps)[if Bps is less then 1000000] or round(Bps/1000000)[if Bps is bigger then 1000000]
        /// </summary>
        /// <param name="rawEthThroughput">raw ethernet throughput to convert.</param>
        /// <returns>calculated throughput</returns>
        internal double CalculateCurrentEthThroughput(int rawEthThroughput)
        {
            try
            {
                double ret = 0.0;
                // -1 is passed through unchanged. Zero and any other negative value give 0.
                if (rawEthThroughput == -1)
                {
                    ret = -1;
                }

                if (rawEthThroughput > 0)
                {
                    // Values of 1000000 and above round to one decimal, smaller ones to two. For
                    // example, 1234567 gives 1.2 and 456789 gives 0.46.
                    ret = Math.Round((double)rawEthThroughput / 1000000d, rawEthThroughput >= 1000000 ? 1 : 2);
                }

                return ret;
            }
            catch (Exception exc)
            {
                // Any failure is logged and reads as 0.
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return 0.0d;
            }
        }

        /// <summary>
        /// Clears Throughput
        /// </summary>
        public void Clear()
        {
            LimitedPeakULThroughput = 0.0d;
            LimitedPeakDLThroughput = 0.0d;
            ULThroughput = 0.0d;
            DLThroughput = 0.0d;
            ULMaxThroughput = 0.0d;
            DLMaxThroughput = 0.0d;
            // TxOpMode is reset to 1, not 0. CapacityLimit is not cleared, so the Limited* caps
            // stay in force.
            TxOpMode = 1;
            ULThroughputRaw = 0.0d;
            DLThroughputRaw = 0.0d;
            ULThroughputEst = 0.0d;
            DLThroughputEst = 0.0d;
        }
    }
}
