namespace WmuxDALImpl
{
    using System;
    using System.Linq;
    using LogoFX.Data;
    using WmuxCommonCS;
    using WmuxDALIntefaces;

    /// <summary>
    /// Represents efficiency data
    /// </summary>
    public class CTxRxRate : Model, ITxRxRate
    {
        /// <summary>
        /// Holds the zero value.
        /// </summary>
        private const string ZERO = "0";

        /// <summary>
        /// Holds TxBytes data
        /// </summary>
        private TxRxRatePair m_txBytes;

        /// <summary>
        /// Holds RxBytes data
        /// </summary>
        private TxRxRatePair m_rxBytes;

        /// <summary>
        /// Holds TxFrames data
        /// </summary>
        private TxRxRatePair m_txFrames;

        /// <summary>
        /// Holds RxFrames data
        /// </summary>
        private TxRxRatePair m_rxFrames;

        /// <summary>
        /// Total frames
        /// </summary>
        private static uint m_totalFrames = 0u;

        /// <summary>
        /// delta total (in frames)
        /// </summary>
        private static double m_sDeltaTotal;

        /// <summary>
        /// polling interval
        /// </summary>
        private static double m_sInterval;

        /// <summary>
        /// RFD value
        /// </summary>
        private static int m_sRfd;

        /// <summary>
        /// default value for frame cycle length
        /// </summary>
        private const int DEFAULT_FRAME_CYCLE_LENGTH = 1001;

        /// <summary>
        /// Maximum number of total frames in second. To calculate this value we need to take the highest RFD supported. 5ms is 200 frames/second and each frame up to 4 frames for each direction. In TDD mode (boost) that will have 800 total frames/second.
        /// </summary>
        private const int MAX_NUMBER_TOTAL_FRAMES_IN_SECOND = 800;

        /// <summary>
        /// Maximum number of frames in second. 5ms is 200 frames/second and each frame up to 730 frames.That will have 146000 frames/second.
        /// </summary>
        private const int MAX_NUMBER_FRAMES_IN_SECOND = 146000;

        /// <summary>
        /// Maximum number of bytes in second. 5ms is 200 frames/second and each frame up to 62500 bytes.That will have 12500000 bytes/second.
        /// </summary>
        private const int MAX_NUMBER_BYTES_IN_SECOND = 12500000;

        /// <summary>
        /// value of 2 in power 31
        /// </summary>
        private const uint HALF_CIRCLE_DELTA = 2147483648;

        /// <summary>
        /// Gets or sets calculated Tx traffic rate in total frames/second.[-1; 0 .. ~150000]
        /// </summary>
        public String TxRateFrames
        {
            // This getter returns the stored text; the value is filled in by whoever calls the
            // Get* methods and assigns the result.
            get
            {
                return m_txFrames.Calculated;
            }

            internal set
            {
                m_txFrames.Calculated = value;
                this.OnPropertyChanged(() => this.TxRateFrames);
            }
        }

        /// <summary>
        /// Gets or sets calculated Rx traffic rate in total frames/second.[-1; 0 .. ~150000]
        /// </summary>
        public String RxRateFrames
        {
            get
            {
                return m_rxFrames.Calculated;
            }

            internal set
            {
                m_rxFrames.Calculated = value;
                this.OnPropertyChanged(() => this.RxRateFrames);
            }
        }

        /// <summary>
        /// Gets or sets calculated Tx traffic rate in megabit/second.[-1; 0.0 .. ~12.5 mbps]
        /// </summary>
        public String TxRateBytes
        {
            get
            {
                return m_txBytes.Calculated;
            }

            internal set
            {
                m_txBytes.Calculated = value;
                this.OnPropertyChanged(() => this.TxRateBytes);
            }
        }

        /// <summary>
        /// Gets or sets calculated Rx traffic rate in megabit/second. [-1; 0.0 .. ~12.5 mbps]
        /// </summary>
        public String RxRateBytes
        {
            get
            {
                return m_rxBytes.Calculated;
            }

            internal set
            {
                m_rxBytes.Calculated = value;
                this.OnPropertyChanged(() => this.RxRateBytes);
            }
        }

        // [TxRx Rates Per LAN Port]

        /// <summary>
        /// Gets or sets calculated Tx traffic rate in total frames/second per sent from CPE LANPort1.[GetEfficiencyInfo - OutFrames - LANPORT1].
        /// </summary>
        public String TxRateFramesLan1
        {
            get
            {
                return m_txFrames.CalculatedLan1;
            }

            internal set
            {
                m_txFrames.CalculatedLan1 = value;
                this.OnPropertyChanged(() => this.TxRateFramesLan1);
            }
        }

        /// <summary>
        /// Gets or sets calculated Rx traffic rate in total frames/second per sent from CPE LANPort1.[GetEfficiencyInfo - InFrames - LANPort1].
        /// </summary>
        public String RxRateFramesLan1
        {
            get
            {
                return m_rxFrames.CalculatedLan1;
            }

            internal set
            {
                m_rxFrames.CalculatedLan1 = value;
                this.OnPropertyChanged(() => this.RxRateFramesLan1);
            }
        }

        /// <summary>
        /// Gets or sets calculated Tx traffic rate in megabit/second per sent from CPE LANPort1.[GetEfficiencyInfo - OutByes - LANPORT1].
        /// </summary>
        public String TxRateBytesLan1
        {
            get
            {
                return m_txBytes.CalculatedLan1;
            }

            internal set
            {
                m_txBytes.CalculatedLan1 = value;
                this.OnPropertyChanged(() => this.TxRateBytesLan1);
            }
        }

        /// <summary>
        /// Gets or sets calculated Rx traffic rate in megabit/second per sent from CPE LANPort1.[GetEfficiencyInfo - InByes - LANPORT1].
        /// </summary>
        public String RxRateBytesLan1
        {
            get
            {
                return m_rxBytes.CalculatedLan1;
            }

            internal set
            {
                m_rxBytes.CalculatedLan1 = value;
                this.OnPropertyChanged(() => this.RxRateBytesLan1);
            }
        }

        /// <summary>
        /// Gets or sets calculated Tx traffic rate in total frames/second per sent from CPE LANPort2.[GetEfficiencyInfo - OutFrames - LANPort2].
        /// </summary>
        public String TxRateFramesLan2
        {
            get
            {
                return m_txFrames.CalculatedLan2;
            }

            internal set
            {
                m_txFrames.CalculatedLan2 = value;
                this.OnPropertyChanged(() => this.TxRateFramesLan2);
            }
        }

        /// <summary>
        /// Gets or sets calculated Rx traffic rate in total frames/second per sent from CPE LANPort2.[GetEfficiencyInfo - InFrames - LANPort2].
        /// </summary>
        public String RxRateFramesLan2
        {
            get
            {
                return m_rxFrames.CalculatedLan2;
            }

            internal set
            {
                m_rxFrames.CalculatedLan2 = value;
                this.OnPropertyChanged(() => this.RxRateFramesLan2);
            }
        }

        /// <summary>
        /// Gets or sets calculated Tx traffic rate in megabit/second per sent from CPE LANPort2.[GetEfficiencyInfo - OutByes - LANPORT2].
        /// </summary>
        public String TxRateBytesLan2
        {
            get
            {
                return m_txBytes.CalculatedLan2;
            }

            internal set
            {
                m_txBytes.CalculatedLan2 = value;
                this.OnPropertyChanged(() => this.TxRateBytesLan2);
            }
        }

        /// <summary>
        /// Gets or sets calculated Rx traffic rate in megabit/second per sent from CPE LANPort2.[GetEfficiencyInfo - InByes - LANPORT2].
        /// </summary>
        public String RxRateBytesLan2
        {
            get
            {
                return m_rxBytes.CalculatedLan2;
            }

            internal set
            {
                m_rxBytes.CalculatedLan2 = value;
                this.OnPropertyChanged(() => this.RxRateBytesLan2);
            }
        }

        /// <summary>
        /// Gets or sets the RFD value.
        /// </summary>
        public int Rfd
        {
            get
            {
                return m_sRfd;
            }

            // The value lands in a static field, so setting it on one instance changes the cycle
            // length for all of them. No change event is raised.
            set
            {
                m_sRfd = value;
            }
        }

        /// <summary>
        /// The get frame cycle length.
        /// </summary>
        /// <returns>associated with the RFD frame length, or default value if in error case.</returns>
        private int GetFrameCycleLength()
        {
            try
            {
                int frameCycleLength = DEFAULT_FRAME_CYCLE_LENGTH;
                int rfdValue = this.Rfd;

                // if the rfd value withtin the validity range.
                if (rfdValue > 0)
                {
                    // Integer division. For example, an Rfd of 5000 gives 1000000 / 5000 = 200.
                    // Zero or negative values keep the default of 1001.
                    frameCycleLength = 1000000 / rfdValue;
                }

                return frameCycleLength;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                return DEFAULT_FRAME_CYCLE_LENGTH;
            }
        }

        /// <summary>
        /// Calculates total frame delta.
        /// </summary>
        /// <param name="currentTotalFrames">
        /// current total frames.
        /// </param>
        /// <param name="backgroundInterval">
        /// Background polling interval.
        /// </param>
        internal void CalculateTotalFramesDelta(uint currentTotalFrames, int backgroundInterval)
        {
            // The delta is reset before anything else, so an early return or an exception leaves
            // it at 0. The Get* methods treat 0 as "no usable delta yet".
            m_sDeltaTotal = 0.0d;
            m_sInterval = backgroundInterval;
            try
            {
                // Check if the current Frames was not initialzied
                if (m_totalFrames == 0)
                {
                    // 0 stands for "not initialized". The first sample is only stored, and so is
                    // any later sample taken while the stored count is 0.
                    m_totalFrames = currentTotalFrames;
                    return;
                }

                // calculate delta with caring overflow case.
                m_sDeltaTotal = Convert.ToDouble(currentTotalFrames - m_totalFrames);

                // the following case we can get only in overflow case. 
                if (currentTotalFrames < m_totalFrames)
                {
                    // check if its really overflow case and convert it each time to interval, so we get compare between frames-frames within same time basis interval.
                    if (m_sDeltaTotal >= (MAX_NUMBER_TOTAL_FRAMES_IN_SECOND * m_sInterval / 1000))
                    {
                        // its may not be truly over flow case, but in case its won't be noticed as overflow and we will get calculated -1 value.
                        m_sDeltaTotal = 0;
                    }
                }

                // update previous value to follow next time
                m_totalFrames = currentTotalFrames;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
            }
        }

        /// <summary>
        /// Gets RxFrames by calculating 2 last captured (via background polling) TotalFFramesRx and CurrentFrameCycleLength.
        /// Calculation: RefreshInterval[in ms]/CurrentFrameCycleLength[in ms] = x[Interval Frames], x[Interval Frames]/Delta(TotalFrames)=y[relative percentage],
        ///              y*CurrentFrameCycleLength==z[Rx Frames]
        /// </summary>
        /// <param name="currentInFrames">
        /// The current in frames.
        /// </param>
        /// <returns>
        /// Calculated Rx traffic in total frames/second, formatted as string
        /// </returns>
        internal String GetRxFrames(uint currentInFrames)
        {
            try
            {
                // initialize previous value first time
                if (m_sDeltaTotal == 0.0d)
                {
                    // With no total-frames delta the frame count is only recorded, and the last
                    // calculated text (which may be null) is returned.
                    m_rxFrames.Previous = currentInFrames;
                    return m_rxFrames.PreviousCalculated;
                }

                // incase its in empty, means first time that we get it or its really zero from device.
                if (m_rxFrames.Previous == 0)
                {
                    m_rxFrames.Previous = currentInFrames;
                }

                // current cycle length according to persisted RFD value.
                int currentCycleLength = this.GetFrameCycleLength();
                // Unsigned subtraction, so a counter that wrapped still yields its forward
                // distance.
                uint delta = currentInFrames - m_rxFrames.Previous;

                // In case of Rx/Tx rate, due to typical PMP structure, where some of these counters are ALWAYS equal to 0. If we get 3 after 50, this is not 0, imho should not display overflow 
                if (delta == 0 && m_rxFrames.PreviousCalculated != null && !m_rxFrames.IsDeltaZeroOccur)
                {
                    // In case we have 2 consecutive delta equal to zero, we want to return previous value in order to provide some stable reflection in case of not constantly increasing RxFrames.
                    m_rxFrames.IsDeltaZeroOccur = true;
                    return m_rxFrames.PreviousCalculated;
                }

                m_rxFrames.IsDeltaZeroOccur = false;

                if (currentInFrames < m_rxFrames.Previous)
                {
                    // check if its really overflow case and convert it each time to interval, so we get compare between frames-frames within same time basis interval.
                    if (delta > HALF_CIRCLE_DELTA)
                    {
                        // this is not an overflow case anyway, its only tricky that we changed the sense of stats, and now it clears itself each 4..6 sec.
                        m_rxFrames.Previous = 0;
                        return CTxRxRate.ZERO;
                    }

                    // The limit scales with the polling interval, for example 146000 frames at
                    // 1000 ms. Beyond it the result is "-1" and the baseline is cleared.
                    if (delta > (MAX_NUMBER_FRAMES_IN_SECOND * m_sInterval / 1000))
                    {
                        m_rxFrames.Previous = 0;
                        return "-1";
                    }
                }

                // apply 'the percentage rule formula' for frames per second.
                long rxFramesOneDigit = (long)Math.Round(Convert.ToDouble(delta) * currentCycleLength / m_sDeltaTotal);

                // Results above the uint maximum are brought back into range by subtracting that
                // maximum.
                if (rxFramesOneDigit > 4294967295L)
                {
                    ////// coming back to zero after maximum value was reached
                    rxFramesOneDigit -= 4294967295L;
                }

                // update previous value to follow next time
                m_rxFrames.Previous = currentInFrames;
                // The text is kept so that the zero-delta and not-ready paths can return it later.
                m_rxFrames.PreviousCalculated = rxFramesOneDigit.ToString();

                return m_rxFrames.PreviousCalculated;
            }
            catch (Exception exc)
            {
                ErrorLogger.addToLog(exc.StackTrace, exc.Message);
                // Any failure is logged and reads as "-1".
                return "-1";
            }
        }
        /// <summary>
        /// Gets RxBytes Rate by calculating 2 last captured (via backgorund polling) TotalFFramesRx, CurrentFrameCycleLength and RxInBytes.
        /// Calculation: RefreshInterval[in ms]/CurrentFrameCycleLength[in ms] = x[Interval Frames], x[Interval Frames]/Delta(TotalFrames)=y[relative percentage],
        ///              y*CurrentFrameCycleLength=z[Rx Frames], z[Rx Frames]*Delta(RxInBytes) = zz[Frame Load in Bytes], zz[Frame Load in Bytes]/125/RefreshInterval[in sec] = final result in Mbps.
        /// </summary>
        /// <param name="currentInBytes">
        /// The current In Bytes.
        /// </param>
        /// <returns>
        /// Calculated Rx traffic in Mbps, formatted as string with one digit prevision (in Mbps)
        /// </returns>
        internal String GetRxBytes(uint currentInBytes)
        {
            try
            {
                // initialize previous value first time
                if (m_sDeltaTotal == 0.0d)
                {
                    m_rxBytes.Previous = currentInBytes;
                    return m_rxBytes.PreviousCalculated;
                }

                // incase its in empty, means first time that we get it or its really zero from device.
                if (m_rxBytes.Previous == 0)
                {
                    m_rxBytes.Previous = currentInBytes;
                }

                // current cycle length according to persisted RFD value.
                int currentCycleLength = this.GetFrameCycleLength();
                uint delta = currentInBytes - m_rxBytes.Previous;

                // In case of Rx/Tx rate, due to typical PMP structure, where some of these counters are ALWAYS equal to 0. If we get 3 after 50, this is not 0, imho should not display overflow 
                if (delta == 0 && m_rxBytes.PreviousCalculated != null && !m_rxBytes.IsDeltaZeroOccur)
                {
                    // In case we have 2 consecutive delta equal to zero, we want to return previous calculated value in order to provide some stable reflection in case of not constantly increasing RxBytes.
                    m_rxBytes.IsDeltaZeroOccur = true;
                    return m_rxBytes.PreviousCalculated;
                }

                m_rxBytes.IsDeltaZeroOccur = false;

                if (currentInBytes < m_rxBytes.Previous)
                {
                    // check if its really overflow case and convert it each time to interval, so we get compare between frames-frames within same time basis interval.
                    if (delta > HALF_CIRCLE_DELTA)
                    {
                        // this is not an overflow case anyway, its only tricky that we changed the sense of stats, and now it clears itself each 4..6 sec.
                        m_rxBytes.Previous = 0;
                        return CTxRxRate.ZERO;
                    }

                    if (delta > (MAX_NUMBER_BYTES_IN_SECOND * m_sInterval / 1000))
                    {
                        m_rxBytes.Previous = 0;
                        return "-1";
                    }
                }

                // apply 'the percentage rule formula' for bytes per second.
                long rxBytesFramesOneDigit = (long)Math.Round(Convert.ToDouble(delta) * currentCycleLength / 1000);

                // checking if we got overflow case (should be)
                if (rxBytesFramesOneDigit > 4294967295L)
                {
                    ////// coming back to zero after maximum value was reached
                    rxBytesFramesOneDigit -= 4294967295L;
                }

                // Dividing by 125 * total-frames delta gives Mbps to one decimal. For example,
                // 200000 / (125 * 800) = 2.0. The format string is the number text itself, which
                // holds no placeholders, so the "0.0" argument is never used.
                string ret = string.Format((Math.Round(rxBytesFramesOneDigit / (125 * m_sDeltaTotal), 1)).ToString(), CTxRxRate.ZERO + ".0");

                // update previous value to follow next time
                m_rxBytes.PreviousCalculated = ret;
                // The baseline moves forward only after a successful calculation. Every early
                // return other than the not-ready and zero-delta paths sets the baseline to 0
                // instead.
                m_rxBytes.Previous = currentInBytes;

                return ret;
            }
            catch (Exception errExc)
            {
                ErrorLogger.addToLog(errExc.StackTrace, errExc.Message);
                return "-1";
            }
        }

        /// <summary>
        /// Gets TxBytes Rate by calculating 2 last captured (via background polling) TotalFramesRx, CurrentFrameCycleLength and TxInBytes.
        /// Calculation: RefreshInterval[in ms]/CurrentFrameCycleLength[in ms] = x[Interval Frames], x[Interval Frames]/Delta(TotalFrames)=y[relative percentage],
        ///              y*CurrentFrameCycleLength=z[Rx Frames], z[Rx Frames]*Delta(RxInBytes) = zz[Frame Load in Bytes], zz[Frame Load in Bytes]/125/RefreshInterval[in sec] = final result in Mbps.
        /// </summary>
        /// <param name="currentOutBytes">
        /// The current Out bytes.
        /// </param>
        /// <returns>
        /// Calculated Tx traffic in Mbps, formatted as string with one digit prevision (in Mbps)
        /// </returns>
        internal String GetTxBytes(uint currentOutBytes)
        {
            try
            {
                // initialize previous value first time
                if (m_sDeltaTotal == 0.0d)
                {
                    m_txBytes.Previous = currentOutBytes;
                    return m_txBytes.PreviousCalculated;
                }

                // incase its in empty, means first time that we get it or its really zero from device.
                if (m_txBytes.Previous == 0)
                {
                    m_txBytes.Previous = currentOutBytes;
                }

                // current cycle length according to persisted RFD value.
                int currentCycleLength = this.GetFrameCycleLength();
                uint delta = currentOutBytes - m_txBytes.Previous;

                // In case of Rx/Tx rate, due to typical PMP structure, where some of these counters are ALWAYS equal to 0. If we get 3 after 50, this is not 0, imho should not display overflow 
                if (delta == 0 && m_txBytes.PreviousCalculated != null && !m_txBytes.IsDeltaZeroOccur)
                {
                    // In case we have 2 consecutive delta equal to zero, we want to return previous calculated value in order to provide some stable reflection in case of not constantly increasing TxBytes.
                    m_txBytes.IsDeltaZeroOccur = true;
                    return m_txBytes.PreviousCalculated;
                }

                m_txBytes.IsDeltaZeroOccur = false;

                // Unlike the Rx methods there is no 2^31 reset check here. Any backward step above
                // the interval limit gives "-1", and one within the limit is computed as a forward
                // wrap.
                if (currentOutBytes < m_txBytes.Previous)
                {
                    if (delta > (MAX_NUMBER_BYTES_IN_SECOND * m_sInterval / 1000))
                    {
                        string retOfTxBytes = "-1";
                        m_txBytes.Previous = 0;
                        return retOfTxBytes;
                    }
                }

                // apply 'the percentage rule formula' for FramesPerSecond
                long txBytesFramesOneDigit = (long)Math.Round(Convert.ToDouble(delta) * currentCycleLength / 1000);

                // checking if we got overflow case (should be)
                if (txBytesFramesOneDigit > 4294967295L)
                {
                    ////// coming back to zero after maximum value was reached
                    txBytesFramesOneDigit -= 4294967295L;
                }

                m_txBytes.Previous = currentOutBytes;

                // This uses the same Mbps conversion as GetRxBytes. For example, 200000 / (125 *
                // 800) = 2.0.
                string ret = string.Format((Math.Round(txBytesFramesOneDigit / (125 * m_sDeltaTotal), 1)).ToString(), CTxRxRate.ZERO + ".0");

                // update previous value to follow next time
                m_txBytes.PreviousCalculated = ret;

                return ret;
            }
            catch (Exception errExc)
            {
                ErrorLogger.addToLog(errExc.StackTrace, errExc.Message);
                return "-1";
            }
        }

        /// <summary>
        /// Gets TxFrames Rate by calculating 2 last captured (via background polling) TotalFFramesRx and CurrentFrameCycleLength.
        /// Calculation: RefreshInterval[in ms]/CurrentFrameCycleLength[in ms] = x[Interval Frames], x[Interval Frames]/Delta(TotalFrames)=y[relative percentage],
        ///              y*CurrentFrameCycleLength==z[Tx Frames]
        /// </summary>
        /// <param name="currentOutFrames">
        /// The current Out Frames.
        /// </param>
        /// <returns>
        /// Calculated Tx traffic in total frames/second, formatted as string
        /// </returns>
        internal String GetTxFrames(uint currentOutFrames)
        {
            try
            {
                // initialize previous value first time
                if (m_sDeltaTotal == 0.0d)
                {
                    m_txFrames.Previous = currentOutFrames;
                    return m_txFrames.PreviousCalculated;
                }

                // incase its in empty, means first time that we get it or its really zero from device.
                if (m_txFrames.Previous == 0)
                {
                    m_txFrames.Previous = currentOutFrames;
                }

              
                // current cycle length according to persisted RFD value.
                int currentCycleLength = this.GetFrameCycleLength();
                uint delta = currentOutFrames - m_txFrames.Previous;

                // In case of Rx/Tx rate, due to typical PMP structure, where some of these counters are ALWAYS equal to 0. If we get 3 after 50, this is not 0, imho should not display overflow 
                if (delta == 0 && m_txFrames.PreviousCalculated != null && !m_txFrames.IsDeltaZeroOccur)
                {
                    // In case we have 2 consecutive delta equal to zero, we want to return previous calculated value in order to provide some stable reflection in case of not constantly increasing TxFrames.
                    m_txFrames.IsDeltaZeroOccur = true;
                    return m_txFrames.PreviousCalculated;
                }

                m_txFrames.IsDeltaZeroOccur = false;

                // As in GetTxBytes there is no 2^31 reset check. Only the per-interval frame limit
                // decides between "-1" and a wrapped delta.
                if (currentOutFrames < m_txFrames.Previous)
                {
                    if (delta > (MAX_NUMBER_FRAMES_IN_SECOND * m_sInterval / 1000))
                    {
                        string retOfTxFrames = "-1";
                        m_txFrames.Previous = 0;
                        return retOfTxFrames;
                    }
                }

                // apply 'the percentage rule formula' for FramesPerSecond
                long txRateFramesOneDigit = (long)Math.Round(Convert.ToDouble(delta) * currentCycleLength / m_sDeltaTotal);

                // checking if we got overflow case (should be)
                if (txRateFramesOneDigit > 4294967295L)
                {
                    ////// coming back to zero after maximum value was reached
                    txRateFramesOneDigit -= 4294967295L;
                }

                // update previous value to follow next time
                m_txFrames.Previous = currentOutFrames;
                m_txFrames.PreviousCalculated = txRateFramesOneDigit.ToString();

                return m_txFrames.PreviousCalculated;
            }
            catch (Exception errExc)
            {
                ErrorLogger.addToLog(errExc.StackTrace, errExc.Message);
                return "-1";
            }
        }

        /// <summary>
        ///   calculates the total throughput in MBytes
        /// </summary>
        /// <param name="counterKbps">
        ///   counter in kBits
        /// </param>
        /// <returns>
        ///   counter in MBits
        /// </returns>
        internal static string GetInMbps(uint counterKbps)
        {
            // The value is divided by 1000 and rounded to one decimal. For example, 12345 gives
            // "12.3".
            return (Math.Round((double)counterKbps / 1000d, 1)).ToString();
        }

        /// <summary>
        /// Clears TxRxRate.
        /// </summary>
        public virtual void Clear()
        {
            // Only the four totals are reset to "0". The per-LAN values, the Rfd and the shared
            // counter state are left as they are.
            this.TxRateFrames = CTxRxRate.ZERO;
            this.RxRateFrames = CTxRxRate.ZERO;
            this.TxRateBytes = CTxRxRate.ZERO;
            this.RxRateBytes = CTxRxRate.ZERO;
        }

        /// <summary>
        /// Upudate TxRx data
        /// </summary>
        /// <param name="other">TxRx data</param>
        public void UpdateData(ITxRxRate other)
        {
            // Every per-port value is copied as well as the totals, and each assignment raises its
            // own change event.
            this.TxRateFrames = other.TxRateFrames;
            this.RxRateFrames = other.RxRateFrames;
            this.TxRateBytes = other.TxRateBytes;
            this.RxRateBytes = other.RxRateBytes;
            this.TxRateFramesLan1 = other.TxRateFramesLan1;
            this.RxRateFramesLan1 = other.RxRateFramesLan1;
            this.TxRateBytesLan1 = other.TxRateBytesLan1;
            this.RxRateBytesLan1 = other.RxRateBytesLan1;
            this.TxRateFramesLan2 = other.TxRateFramesLan2;
            this.RxRateFramesLan2 = other.RxRateFramesLan2;
            this.TxRateBytesLan2 = other.TxRateBytesLan2;
            this.RxRateBytesLan2 = other.RxRateBytesLan2;
        }
    }
}
